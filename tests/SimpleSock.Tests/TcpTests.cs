/*
 * Tests the TCP server and client over loopback. Each test gets a fresh instance with its own
 * server, free port and event queue, and every handler only adds a short text to the queue, which
 * the test waits on with Until. served holds the most recently accepted connection.
 */
using System.Collections.Concurrent;
using System.Text;
using org.talbetec.simplesock;
using Xunit;

public class TcpTests {
	private readonly BlockingCollection<string> events = new BlockingCollection<string>();
	private readonly SSServer server = new SSServer();
	private readonly int port = Net.FreePort();
	private SSClient served;

	public TcpTests() {
		SSClient.InitDispatcher();
		server.onError += (s, code, message) => events.Add("server " + code);
		server.onStoppedListening += s => events.Add("stopped");
		server.onIncomingConnection += (s, tcp) => {
			served = new SSClient(false);
			served.onDataReceived += (c, data) => events.Add("served got " + Encoding.ASCII.GetString(data));
			served.onClosed += c => events.Add("served closed");
			served.accept(tcp);
			events.Add("accepted");
		};
	}

	private StringClient Connect() {
		var client = new StringClient();
		client.onConnected += c => events.Add("connected");
		client.onStringData += (c, text) => events.Add("client got " + text);
		client.onClosed += c => events.Add("client closed");
		client.onError += (c, code, message) => events.Add(code + " " + message);
		client.onStateChange += (c, state) => events.Add("client " + state);
		client.connect("127.0.0.1", port, false);
		return client;
	}

	private string Until(params string[] prefixes) {
		return Net.Until(events, prefixes);
	}

	[Fact]
	public void ListenAcceptConnectSendAndReceiveBothWays() {
		server.listen(port);
		var client = Connect();
		Until("connected", "accepted");
		Assert.Equal("127.0.0.1", served.IP_Address());
		client.send("hello");
		Assert.Equal("served got hello", Until("served got"));
		served.send(Encoding.ASCII.GetBytes("welcome"));
		Assert.Equal("client got welcome", Until("client got"));
		Assert.Equal("127.0.0.1", client.IP_Address());
		client.disconnect();
		Until("client closed");
		server.stopListening();
		Until("stopped");
	}

	[Fact]
	public void DisconnectReportsOneCloseAndTheStateAndTheServedSideCloses() {
		server.listen(port);
		// Runs twenty rounds. After the three expected events the queue is drained until it stays
		// empty for 100 ms, and any further client closed fails the test.
		for (int i = 0; i < 20; i++) {
			var client = Connect();
			Until("connected", "accepted");
			client.disconnect();
			Until("client closed", "client CS_Disconnected", "served closed");
			string item;
			while (events.TryTake(out item, 100))
				Assert.NotEqual("client closed", item);
		}
		server.stopListening();
	}

	[Fact]
	public void ManySendsArriveWholeAndInOrder() {
		server.listen(port);
		var client = Connect();
		Until("connected", "accepted");
		var got = new StringBuilder();
		var sent = new StringBuilder();
		served.onDataReceived += (c, data) => { lock (got) got.Append(Encoding.ASCII.GetString(data)); };
		// TCP keeps no message boundaries, so the 20000 texts, 0;1;2;..., are compared as one
		// concatenated string.
		for (int i = 0; i < 20000; i++) {
			client.send(i + ";");
			sent.Append(i + ";");
		}
		// Polls up to 100 times at 100 ms each, 10 s in all, until as many characters have arrived
		// as were sent.
		for (int wait = 0; wait < 100 && got.Length < sent.Length; wait++)
			System.Threading.Thread.Sleep(100);
		lock (got)
			Assert.Equal(sent.ToString(), got.ToString());
		client.disconnect();
		server.stopListening();
	}

	[Fact]
	public void ListenTwiceOrOnAPortInUseFails() {
		server.listen(port);
		// A second listen on the same server, and then a listen by another server on the taken
		// port, must each report SSE_ListenFailed.
		server.listen(port);
		Until("server SSE_ListenFailed");
		var other = new SSServer();
		other.onError += (s, code, message) => events.Add("other " + code);
		other.listen(port);
		Until("other SSE_ListenFailed");
		server.stopListening();
	}

	[Fact]
	public void ConnectRefusedConnectTwiceSendUnconnectedAndAcceptWhileConnectedFail() {
		// Nothing listens yet, so the connection is refused.
		var client = Connect();
		Until("SSE_ConnectionFailed");
		client.send("lost");
		Until("SSE_SendingWhileNotConnected");
		server.listen(port);
		client = Connect();
		Until("connected");
		client.connect("127.0.0.1", port, false);
		Assert.Equal("SSE_ConnectionFailed Already connected!", Until("SSE_"));
		// Calling accept on an already connected client is refused with its own error code.
		client.accept(new System.Net.Sockets.TcpClient());
		Until("SSE_AcceptAttemptWhileConnecting");
		client.disconnect();
		server.stopListening();
	}

	[Fact]
	public void StoppingAServerWithAPendingAcceptLeavesTheProgramRunning() {
		// Runs StopServerWithPendingAccepts in a child process, where a thread ending with an
		// exception shows up as a non-zero exit code.
		Net.RunsToTheEnd("server");
	}

	internal void StopServerWithPendingAccepts() {
		for (int i = 0; i < 5; i++) {
			server.listen(port);
			var client = Connect();
			Until("accepted");
			client.disconnect();
			server.stopListening();
			Until("stopped");
		}
		server.listen(port);
		// This connection is left open, so stopListening runs while a served connection is live.
		Connect();
		Until("accepted");
		server.stopListening();
		Until("stopped");
		// Stopped as an accept completes; a port of its own each time, as the accepted connections stay
		for (int i = 0; i < 50; i++) {
			int free = Net.FreePort();
			server.listen(free);
			new System.Net.Sockets.TcpClient("127.0.0.1", free);
			server.stopListening();
		}
	}
}
