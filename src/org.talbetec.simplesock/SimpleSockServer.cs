/*
 * SSServer listens on one port on all local interfaces and accepts clients asynchronously. Each
 * accept callback first re-arms the next accept, then posts onIncomingConnection with the new
 * TcpClient to the Dispatcher, and the client is closed if no handler is attached. Errors and the
 * stop notification go through the Dispatcher too. stopListening marks the state before stopping
 * the listener, so the accept that then fails counts as a shutdown and is not retried.
 */
using System;
using System.Net.Sockets;
using org.talbetec.dispatching;
using System.Threading;
using System.Net;

namespace org.talbetec.simplesock
{
/// <summary>
/// Values start at 1, so default(SSS_State) matches neither member.
/// </summary>
public enum SSS_State {
	SSS_NotListening = 1,
	SSS_Listening = 2
}


/**
 * Server socket class: listens at a certain port for incoming connections
 */
public class SSServer {
	public delegate void OnErrorDelegate(SSServer source, SS_ERROR errcode, String message);
	public delegate void OnIncomingConnectionDelegate(SSServer source, TcpClient newclient);
	public delegate void OnStoppedListeningDelegate(SSServer source);

	public event OnErrorDelegate onError = null;
	public event OnIncomingConnectionDelegate onIncomingConnection = null;
	public event OnStoppedListeningDelegate onStoppedListening = null;

	private TcpListener listener;
	private int port;
	private SSS_State state;

	public SSServer() {
		state = SSS_State.SSS_NotListening;
	}
	~SSServer() {
		stopListening();
	}

	private void throwError(SS_ERROR errcode, String message) {
		Dispatcher.invoke(
			delegate() {
				if (onError != null)
					onError(this, errcode, message);
			});
	}

	/// <summary>
	/// Binds IPAddress.Any on the port. A failure, such as a port already in use, is reported as
	/// SSE_ListenFailed with the exception message, and state stays SSS_NotListening.
	/// </summary>
	public void listen(int port) {
		if (state == SSS_State.SSS_Listening) {
			throwError(SS_ERROR.SSE_ListenFailed, "Already listening!");
			return;
		}
        
		this.port = port;

		try {
			listener = new TcpListener(IPAddress.Any, port);
			listener.Start();
			state = SSS_State.SSS_Listening;

			beginListening(listener);
		} catch (Exception e) {
			Dispatcher.invoke(
				delegate() {
					if (onError != null)
						onError(this, SS_ERROR.SSE_ListenFailed, "Failed listening: " + e.Message);
				});
		}
	}

	ManualResetEvent tcpClientConnected = new ManualResetEvent(false);



	/// <summary>
	/// Runs on a thread-pool thread for each completed accept; AsyncState carries the listener that
	/// started it.
	/// </summary>
	public void DoAcceptTcpClientCallback(IAsyncResult ar) {
		TcpListener listener = (TcpListener)ar.AsyncState;

		TcpClient client = null;
		
		try {
			client = listener.EndAcceptTcpClient(ar);
		} catch (Exception) {
			// EndAcceptTcpClient throws once the listener is stopped; after stopListening this
			// ends the accept chain, and otherwise accepting resumes.
			if (state == SSS_State.SSS_NotListening)
				return;
				
			beginListening(listener);
			
			return;
		}

		Console.WriteLine("Client connected completed");

		// Re-armed before notifying, so other clients can be accepted while the handler runs.
		beginListening(listener);
		
		Dispatcher.invoke(
			delegate() {
				if (onIncomingConnection != null)
					onIncomingConnection(this, client);
				else
					client.Close();
			}
		);
	}


	// A callback goes on accepting on its own listener, which listen() may have replaced since
	private void beginListening(TcpListener listener) {
		try {
			listener.BeginAcceptTcpClient(new AsyncCallback(DoAcceptTcpClientCallback), listener);
		} catch (Exception) when (state == SSS_State.SSS_NotListening || listener != this.listener) {
			// stopListening stopped it after its last accept completed
		}
	}

	/// <summary>
	/// Sets SSS_NotListening before Stop, so the accept callback that fails as a result sees it and
	/// does not re-arm. When not listening it does nothing, so the finalizer's call raises nothing
	/// then.
	/// </summary>
	public void stopListening() {
		if ((state == SSS_State.SSS_Listening) && (listener != null)) {
			state = SSS_State.SSS_NotListening;
			listener.Stop();
			Dispatcher.invoke(
				delegate() {
					if (onStoppedListening != null)
						onStoppedListening(this);
				}
			);
		}
	}


} // SSServer

}
