/*
 * Wraps one IPv4 UDP socket that binds to a port and keeps one asynchronous receive pending,
 * re-arming it after each datagram. It also sends datagrams asynchronously to a given address.
 * Received data and errors are queued with Dispatcher.invoke, so handlers run one at a time on the
 * dispatcher thread. stop() closes the socket and puts a fresh unbound one in its place, so
 * startListening can be called again. Each receive carries its own socket as state, so it never
 * touches a replacement.
 */
using System;
using System.Net.Sockets;
using org.talbetec.dispatching;
using System.Net;

namespace org.talbetec.simplesock
{

/**
 * UDP (datagram connectionless) socket class
 */
public class SSUdpClient {
	public delegate void OnDataReceivedDelegate(SSUdpClient source, byte[] data, String sourceIp, int sourcePort);
	public delegate void OnErrorDelegate(SSUdpClient source, SS_ERROR error_type, String message);

	public event OnDataReceivedDelegate onDataReceived = null;
	public event OnErrorDelegate onError = null;

	/// <summary>
	/// Every receive writes into this buffer, so dataReceived copies each datagram out before the
	/// next receive can overwrite it.
	/// </summary>
	private byte[] buffer = new byte[16384];
	private Socket socket;

	private String clientIp;
	private int clientPort;
	private int listenPort;

	private bool listening = false;
	
	
	public SSUdpClient() {
		socket = new Socket(AddressFamily.InterNetwork, SocketType.Dgram, ProtocolType.Udp);

	}

	public void stop() {
		if (socket != null) {
			listening = false;
			socket.Close();
			socket = new Socket(AddressFamily.InterNetwork, SocketType.Dgram, ProtocolType.Udp);
		}
	}


	public void startListening() {
		startListening(0);
	}

	public void startListening(int port) {
		if (listening) {
			throwError(SS_ERROR.SSE_ListenFailed, "Already listening!");
			return;
		}
		try {
			IPEndPoint ep = new IPEndPoint(IPAddress.Any, port);
			// A port of 0 lets the system choose, so the real port is read back after the bind for
			// getListenPort.
			socket.Bind(ep);

			EndPoint senderPoint = new IPEndPoint(IPAddress.Any, 0);

			socket.BeginReceiveFrom(buffer, 0, buffer.Length, SocketFlags.None, ref senderPoint, dataReceived, socket);
			
			listenPort = ((IPEndPoint)socket.LocalEndPoint).Port;
			
			listening = true;
		} catch (Exception e) {
			// Any failure here, of the bind or of the first receive, is reported as SSE_PortInUse,
			// and listening stays false.
			throwError(SS_ERROR.SSE_PortInUse, "UDP port " + port + " already in use: " + e.Message);
		}
	}
	
	public int getListenPort() {
		return listenPort;
	}

	public void sendData(String ip, int port, byte[] data) {
		clientIp = ip;
		clientPort = port;

		IPEndPoint ep;
		ep = new IPEndPoint(IPAddress.Parse(this.clientIp), port);
		socket.BeginSendTo(data, 0, data.Length, SocketFlags.None, ep, OnSent, null);
	}

	private void OnSent(IAsyncResult result) {
		try {
			socket.EndSendTo(result);
		} catch (Exception e) {
			throwError(SS_ERROR.SSE_ConnectionFailed, "Failed to send: " + e.Message);
		}
	}

	private void dataReceived(IAsyncResult result) {
		// The socket this receive was begun on: stop() may have put a new one in the field since
		Socket socket = (Socket)result.AsyncState;
		try {
			EndPoint sender = new IPEndPoint(IPAddress.Any, 0);
			int bytesread = socket.EndReceiveFrom(result, ref sender);

			byte[] receivedBytes = new byte[bytesread];
			for (int i = 0; i < bytesread; i++) {
				receivedBytes[i] = buffer[i];
			}

			Dispatcher.invoke(
				delegate() {
					if (onDataReceived != null)
						onDataReceived(this, receivedBytes, ((IPEndPoint)sender).Address.ToString(), ((IPEndPoint)sender).Port);
				});
		} catch (Exception e) {
			throwError(SS_ERROR.SSE_ReceiveFailed, "Receiving data failes: " + e.Message);
		}
		
		// Enter listening mode again, unless stop() closed the socket
		if (!listening)
			return;
		EndPoint senderPoint = new IPEndPoint(IPAddress.Any, 0);
		try {
			// This uses the socket the completed receive was on. After stop() and a new
			// startListening, a late callback of the old socket lands in the catch below instead
			// of adding a second receive to the new socket.
			socket.BeginReceiveFrom(buffer, 0, buffer.Length, SocketFlags.None, ref senderPoint, dataReceived, socket);
		} catch (ObjectDisposedException) {
			// stop() closed it meanwhile
		}
	}



	private void throwError(SS_ERROR code, String message) {
		Dispatcher.invoke(
		delegate() {
			if (onError != null)
				onError(this, code, message);
		});
	}

} // SSUDPClient

}
