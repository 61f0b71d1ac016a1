/*
 * SSClient wraps a TcpClient, optionally layered with an SslStream. It either connects on its own
 * through BeginConnect, or adopts a TcpClient that SSServer has already accepted. Once connected,
 * two background threads run: one drains a locked send queue, polling every millisecond, and one
 * reads chunks of up to 1024 bytes and posts copies to the Dispatcher, which calls onIncomingData.
 * Most events and state changes reach handlers through Dispatcher.invoke, and InitDispatcher
 * starts that dispatcher. When one worker ends it aborts the other, and state checks decide which
 * path raises onClosed. StringClient and SimpleMessageClient override onIncomingData to interpret
 * the bytes.
 */
using System;
using System.Collections.Generic;
using System.Net.Sockets;
using System.IO;
using System.Text;
using System.Threading;
using System.Net.Security;
using System.Reflection;
using org.talbetec.dispatching;

namespace org.talbetec.simplesock
{
/**
 * Client socket class for connecting to a SimpleSockServer
 */
public class SSClient {
	/// <summary>
	/// Event signatures; each passes the client that raised it as source.
	/// </summary>
	public delegate void OnConnectedDelegate(SSClient source);
	public delegate void OnErrorDelegate(SSClient source, SS_ERROR error_type, String message);
	public delegate void OnClosedDelegate(SSClient source);
	public delegate void OnDataReceivedDelegate(SSClient source, byte[] data);
	public delegate void OnStateChangeDelegate(SSClient source, CONNECT_STATE newstate);

	/// <summary>
	/// Replaced by connect() and accept(); connect() closes the previous one first.
	/// </summary>
	private TcpClient client;
	/// <summary>
	/// Only set when sslconnection is true; both worker threads then read and write through it
	/// instead of the raw socket.
	/// </summary>
	private SslStream sslStream;

	private String host;
	private int port;

	public event OnConnectedDelegate onConnected = null;
	public event OnErrorDelegate onError = null;
	public event OnClosedDelegate onClosed = null;
	public event OnDataReceivedDelegate onDataReceived = null;
	public event OnStateChangeDelegate onStateChange = null;

	private Thread receiveThread;
	private Thread sendThread;

	/// <summary>
	/// Read by both worker threads to decide whether to keep looping and who reports the close;
	/// assigned only inside setState.
	/// </summary>
	private CONNECT_STATE state;
	/// <summary>
	/// Set by disconnect() while a BeginConnect is pending; connectResult checks it before anything
	/// else.
	/// </summary>
	private bool abortConnecting = false;
	private Boolean sslconnection;

	/// <summary>
	/// Filled by send() and drained by the send thread, both under its lock; connect() replaces it,
	/// so data queued for an earlier connection is dropped.
	/// </summary>
	private Queue< byte[] > sendqueue = new Queue<byte[]>();
	
	public static void InitDispatcher() {
		Dispatcher.InitDispatcher();
		Dispatcher.StartDispatcher();
	}
	
	public SSClient(Boolean SSL) {
		client = new TcpClient();
		// state already defaults to CS_Disconnected (the enum's first member), so this raises no
		// onStateChange.
		setState(CONNECT_STATE.CS_Disconnected);
		
		sslconnection = SSL;
	}

	/// <summary>
	/// Runs on the finalizer thread; only a live connection is closed, and disconnect() then raises
	/// onClosed.
	/// </summary>
	~SSClient() {
		if (state == CONNECT_STATE.CS_Connected)
			disconnect();
	}
	
	
	/// <summary>
	/// Fires onStateChange only on an actual change, and posts it to the Dispatcher rather than
	/// running it on the calling socket thread. The captured st is what gets reported, even if
	/// state changes again before the delegate runs.
	/// </summary>
	private void setState(CONNECT_STATE st) {
		if (state != st) {
			state = st;
			Dispatcher.invoke(delegate() {
				if (onStateChange != null)
					onStateChange(this, st);
			});
		}
	}
	
	// Client certificates are optional: a missing one is accepted, an invalid one is rejected
    private bool VerifyClientCertificate(object sender,
	System.Security.Cryptography.X509Certificates.X509Certificate certificate,
	System.Security.Cryptography.X509Certificates.X509Chain chain,
	SslPolicyErrors sslPolicyErrors) {
	
		return sslPolicyErrors == SslPolicyErrors.None || sslPolicyErrors == SslPolicyErrors.RemoteCertificateNotAvailable;
	}

	/// <summary>
	/// Returns at once; the outcome arrives in connectResult on a thread-pool thread. In any state
	/// other than CS_Disconnected it only reports SSE_ConnectionFailed.
	/// </summary>
	public void connect(String host, int port, Boolean ReuseAddress) {
		if (state != CONNECT_STATE.CS_Disconnected) {
			throwError(SS_ERROR.SSE_ConnectionFailed, "Already connected!");
			return;
		}

		// A closed TcpClient cannot be reused, so a fresh one is created below.
		if (client != null)
			client.Close();

		client = new TcpClient();
		sendqueue = new Queue<byte[]>();

		this.host = host;
		this.port = port;

		setState(CONNECT_STATE.CS_Connecting);
		// Cleared here so that a flag left set by an earlier aborted attempt does not cancel this
		// one.
		abortConnecting = false;

		if (ReuseAddress) {
			// Set before BeginConnect, since socket options must be in place before the socket
			// binds.
			client.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, true);
		}
		client.BeginConnect(host, port, new AsyncCallback(connectResult), null);
	}

	/// <summary>
	/// Reports an error by posting onError to the Dispatcher; nothing is thrown, so callers must
	/// return on their own after calling it.
	/// </summary>
	private void throwError(SS_ERROR errcode, String message) {
		Dispatcher.invoke(
			delegate () {
				if (onError != null)
					onError(this, errcode, message);
			});
	}


	/// <summary>
	/// Adopts a TcpClient already accepted by SSServer. With SSL it authenticates synchronously as
	/// the server, loading sskey.pfx from the executing assembly's directory, allowing only TLS
	/// 1.2, requesting no client certificate and checking revocation. An authentication failure
	/// throws to the caller. Unlike connectResult, this raises no onConnected.
	/// </summary>
	public void accept(TcpClient client) {
		if (state == CONNECT_STATE.CS_Disconnected) {
			this.client = client;
			
			if (sslconnection) {
				sslStream = new SslStream(client.GetStream(), false, new RemoteCertificateValidationCallback(VerifyClientCertificate));
				System.Reflection.Assembly execAssembly = System.Reflection.Assembly.GetExecutingAssembly();
				String exec_path_name = Path.GetDirectoryName(execAssembly.Location);
				
				var cert = new System.Security.Cryptography.X509Certificates.X509Certificate2(Path.Combine(exec_path_name, "sskey.pfx"), "<pfx-password>");
				
				sslStream.AuthenticateAsServer(cert, false, System.Security.Authentication.SslProtocols.Tls12, true);
			}
			setState(CONNECT_STATE.CS_Connected);
			beginSendingAndReceiving();

		} else {
			throwError(SS_ERROR.SSE_AcceptAttemptWhileConnecting, "Can not accept a connection while being connected!");
		}

	}



	/// <summary>
	/// Completion callback of BeginConnect. The order is the abort check, then EndConnect, then the
	/// optional TLS handshake. Only after all three does it set CS_Connected, raise onConnected and
	/// start the worker threads.
	/// </summary>
	private void connectResult(IAsyncResult o) {
		if (abortConnecting) {
			// The connect may have succeeded despite the abort, so the socket is disconnected
			// before the close is reported.
			if (client.Client.Connected)
				client.Client.Disconnect(true);
			setState(CONNECT_STATE.CS_Disconnected);
			Dispatcher.invoke(delegate() {
				if (onClosed != null)
					onClosed(this);
			});
			return;
		}
		
		try {
            // Rethrows the connect failure, such as a refused connection or an unreachable host.
            client.Client.EndConnect(o);
		} catch (Exception e) {
			throwError(SS_ERROR.SSE_ConnectionFailed, e.Message);
			setState(CONNECT_STATE.CS_Disconnected);
			return;
		}

		if (client.Connected) {
			if (sslconnection) {
				try {
					sslStream = new SslStream(client.GetStream(), false, new RemoteCertificateValidationCallback(VerifyClientCertificate));
					// The server certificate must validate against host; a missing one passes
					// VerifyClientCertificate.
					sslStream.AuthenticateAsClient(host);
				} catch (Exception e) {
					// Closes the TCP connection so that a failed handshake leaves no open socket
					// behind.
					client.Close();
					throwError(SS_ERROR.SSE_ConnectionFailed, e.Message);
					setState(CONNECT_STATE.CS_Disconnected);
					return;
				}
			}
			// Set before the threads start, because the send loop runs only while the state is
			// CS_Connected.
			setState(CONNECT_STATE.CS_Connected);
			Dispatcher.invoke(delegate() {
				if (onConnected != null)
					onConnected(this);
			});
			beginSendingAndReceiving();
		} else {
			setState(CONNECT_STATE.CS_Disconnected);
			throwError(SS_ERROR.SSE_ConnectionFailed, "Connection failed!");
		}
	}



	/// <summary>
	/// Both are background threads, so they do not keep the process alive at exit.
	/// </summary>
	private void beginSendingAndReceiving() {
		receiveThread = new Thread(new ThreadStart(beginReceiving));
		receiveThread.IsBackground = true;
		receiveThread.Priority = ThreadPriority.Lowest;
		receiveThread.Start();

		sendThread = new Thread(new ThreadStart(beginSending));
		sendThread.IsBackground = true;
		sendThread.Priority = System.Threading.ThreadPriority.Lowest;
		sendThread.Start();

	}

	/// <summary>
	/// Count is read outside the lock; this is the only thread that dequeues, so between the check
	/// and the Dequeue the count can only grow. A send error reports SSE_SendingWhileNotConnected,
	/// and ThreadAbortException comes from the receive thread ending.
	/// </summary>
	private void beginSending() {
		try {
			while (state == CONNECT_STATE.CS_Connected) {
				
				Thread.Sleep(1);
				while (sendqueue.Count > 0) {
					byte[] data;
					lock (sendqueue)
						data = sendqueue.Dequeue();

					if (data != null) {
						if (!sslconnection) {
							client.Client.Send(data);
						} else {
							// When the SslStream cannot write, the item is dropped without an
							// error.
							if (sslStream.CanWrite)
								sslStream.Write(data);
						}
					}
				}
			}
		} catch (Exception e) when (e is SocketException || e is IOException || e is AggregateException) {
			throwError(SS_ERROR.SSE_SendingWhileNotConnected, e.Message);
		} catch (ThreadAbortException) {

		}


		// Where the state changed, the receive thread or disconnect() is ending the connection and reports it
		if (receiveThread.IsAlive && state == CONNECT_STATE.CS_Connected)
			receiveThread.Abort();

		// If another path already set CS_Disconnected, this raises nothing.
		setState(CONNECT_STATE.CS_Disconnected);
	}


	/// <summary>
	/// Runs on the Dispatcher, posted by the receive thread. Overrides replace this, so
	/// onDataReceived fires only if they call base.
	/// </summary>
	protected virtual void onIncomingData(byte[] data) {
		if (onDataReceived != null)
			onDataReceived(this, data);
	}

	/// <summary>
	/// Reads until the peer closes, an I/O error occurs or the thread is aborted. The disconnected
	/// flag separates a peer close or error from the other exits.
	/// </summary>
	private void beginReceiving() {
		Boolean disconnected = false;

		try {
			BinaryReader read;

			if (!sslconnection)
				read = new BinaryReader(client.GetStream());
			else
				read = new BinaryReader(sslStream);

			while (client.Connected) {
				byte[] buffer = new byte[1024];
				try {
					int readbytes = 0;

					if (!sslconnection) {
						// Workaround for known bug in .NET framework, reading on zero file handle will crash .NET server when closing client socket
						// However, reading 0 bytes directly before reading for real will solve the problem. Because this only applies when socket is closed, it won't reuce performance
						// Details here: http://msdn.microsoft.com/en-us/library/system.net.sockets.socket.available.aspx
						client.Client.Send(new byte[0]);
						
						// Blocks until data arrives; 0 bytes means the peer closed the connection.
						readbytes = client.Client.Receive(buffer, 1024, SocketFlags.None);
					} else {
						// If the stream cannot read, readbytes stays 0 and is handled as a
						// disconnect.
						if (sslStream.CanRead) {
							readbytes = sslStream.Read(buffer, 0, 1024);
						}
					}

					if (readbytes > 0) {
						// Copies only the bytes read: a 300-byte read from the 1024-byte buffer
						// yields a 300-byte array.
						byte[] newbytes = new byte[readbytes];

						for (int i = 0; i < newbytes.Length; i++)
							newbytes[i] = buffer[i];

						// Handled on the Dispatcher thread, never on this receive thread.
						Dispatcher.invoke(
							delegate() {
								onIncomingData(newbytes);
							});
					} else {
						disconnected = true;
						break;
					}
                } catch (Exception e) when (e is SocketException || e is IOException || e is AggregateException) {
					disconnected = true;
					break;
				}
			}
		} catch (ThreadAbortException) {
		}
		
		// Without a peer close or error, the loop ended because client.Connected turned false or
		// the thread was aborted, so the socket is disconnected in an orderly way. Otherwise it is
		// closed.
		if (!disconnected) {
			try {
				if (client.Connected)
					client.Client.Disconnect(true);
			} catch (SocketException) {
			}
		} else {
			client.Close();
		}

		try {
			// Aborts the send thread so that both workers end together.
			if (sendThread.IsAlive)
				sendThread.Abort();

			// disconnect() has reported its own close
			if (state != CONNECT_STATE.CS_Disconnected) {
				setState(CONNECT_STATE.CS_Disconnected);
				Dispatcher.invoke(delegate() {
					if (onClosed != null)
						onClosed(this);
				});
			}
		} catch (Exception) {
			
		}
		
	}

	public CONNECT_STATE getConnectionState() {
		return state;
	}
	
	public String IP_Address() {
		if (state == CONNECT_STATE.CS_Connected) {
			var rep = (System.Net.IPEndPoint)client.Client.RemoteEndPoint;
			return rep.Address.ToString();
		}
		return "0.0.0.0";
	} // IP_Address

	/// <summary>
	/// In CS_Connecting it only flags the pending connect. In CS_Connected it shuts the socket
	/// down, which makes the blocked receive thread return. onClosed is raised here directly on the
	/// calling thread, in every state.
	/// </summary>
	public void disconnect() {
		switch (state) {
			case CONNECT_STATE.CS_Connecting:
				// abort connecting
				abortConnecting = true;
				break;

			case CONNECT_STATE.CS_Connected:
				// Set before the shutdown wakes the receive thread, so that it leaves the report to this call
				setState(CONNECT_STATE.CS_Disconnected);
				try {
					if (client.Client.Connected)
						client.Client.Shutdown(SocketShutdown.Both);
				} catch (Exception) {
					// It wouldn't care if shutting down socket fails, since we will disconnect recently!
				}
				break;
		}

		if (onClosed != null)
			onClosed(this);
		// Covers the CS_Connecting case; in the other states the state is already CS_Disconnected,
		// so nothing fires.
		setState(CONNECT_STATE.CS_Disconnected);
	}

	/// <summary>
	/// Only queues the bytes, which the send thread writes in order. null is ignored, and calling
	/// this while not connected posts SSE_SendingWhileNotConnected instead.
	/// </summary>
	public void send(byte[] b) {
		if (state != CONNECT_STATE.CS_Connected) {
			Dispatcher.invoke(
			delegate() {
				if (onError != null)
					onError(this, SS_ERROR.SSE_SendingWhileNotConnected, "Trying to send data while not being connected!");
			});
			return;
		}
		
		if (b != null) {
			lock (sendqueue)
				sendqueue.Enqueue(b);
		}
	}


} // SSClient


/// <summary>
/// Accumulates received bytes across reads, because TCP chunks do not follow message boundaries.
/// Once two bytes are present it reads them as a big-endian size: 0x01 0x2C gives 1*256+44 = 300.
/// </summary>
class SimpleMessageClient: SSClient {
	
	private List<byte> incomingBuffer = new List<byte>();
	
	public SimpleMessageClient(Boolean SSL): base(false) {
	}
	
	public void sendMessage(SimpleMessage message) {
		
	}
	
	protected override void onIncomingData(byte[] data) {
		incomingBuffer.AddRange(data);
		
		if (incomingBuffer.Count >= 2) {
			int login_size = incomingBuffer[0] * 256 + incomingBuffer[1];
		}
	}
}



/// <summary>
/// Decodes each received chunk as ASCII and raises onStringData instead of onDataReceived. A chunk
/// follows TCP read boundaries, so one logical string may arrive split across calls.
/// </summary>
public class StringClient: SSClient {
	public delegate void OnStringData(StringClient source, String data);
	
	public event OnStringData onStringData = null;
	
	public StringClient(): base(false) {
	}
	
	protected override void onIncomingData(byte[] data) {
		var chardata = Encoding.ASCII.GetChars(data);
		
		if (onStringData != null)
			onStringData(this, new String(chardata));
	}
	
	/// <summary>
	/// Encodes as ASCII before queueing; characters outside ASCII are sent as '?'.
	/// </summary>
	public void send(String data) {
		send(Encoding.ASCII.GetBytes(data));
	}
}

}
