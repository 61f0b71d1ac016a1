/*
 * Runs an echo service on one port number given as the first argument: a TCP server whose accepted
 * connections send each received chunk back, and a UDP socket that returns each datagram to the
 * address and port it came from. Both log what they echo. All the handlers run as queued calls,
 * and the main thread then sleeps for good so that the process stays up.
 */
using System;
using System.Text;
using System.Threading;
using org.talbetec.simplesock;

/**
 * Echoes back what it gets on the port given on its command line, over TCP (SSServer and SSClient)
 * and over UDP (SSUdpClient), and prints it.
 */
static class Program {
	static void Main(string[] args) {
		// args[0] must be present and numeric, or the index or int.Parse throws before anything
		// listens.
		int port = int.Parse(args[0]);
		SSClient.InitDispatcher();

		var server = new SSServer();
		server.onError += (s, code, message) => Console.WriteLine("TCP error " + code + ": " + message);
		server.onIncomingConnection += (s, tcp) => {
			var client = new SSClient(false);
			client.onDataReceived += (c, data) => {
				Console.WriteLine("TCP from " + c.IP_Address() + ": " + Encoding.ASCII.GetString(data).TrimEnd());
				c.send(data);
			};
			client.onClosed += c => Console.WriteLine("TCP connection closed");
			client.accept(tcp);
			Console.WriteLine("TCP connection from " + client.IP_Address());
		};
		server.listen(port);

		var udp = new SSUdpClient();
		udp.onError += (u, code, message) => Console.WriteLine("UDP error " + code + ": " + message);
		udp.onDataReceived += (u, data, ip, fromPort) => {
			Console.WriteLine("UDP from " + ip + ":" + fromPort + ": " + Encoding.ASCII.GetString(data).TrimEnd());
			u.sendData(ip, fromPort, data);
		};
		// TCP and UDP have separate port spaces, so the same number serves both protocols.
		udp.startListening(port);

		Console.WriteLine("Echoing on port " + port + ", TCP and UDP; Ctrl+C ends");
		// The dispatcher thread is a background thread, as are the socket callbacks, so neither
		// keeps the process alive; this sleep does.
		Thread.Sleep(Timeout.Infinite);
	}
}
