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
	public void ListenTwiceOrOnAPortInUseFails() {
		server.listen(port);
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
		var client = Connect();
		Until("SSE_ConnectionFailed");
		client.send("lost");
		Until("SSE_SendingWhileNotConnected");
		server.listen(port);
		client = Connect();
		Until("connected");
		client.connect("127.0.0.1", port, false);
		Assert.Equal("SSE_ConnectionFailed Already connected!", Until("SSE_"));
		client.accept(new System.Net.Sockets.TcpClient());
		Until("SSE_AcceptAttemptWhileConnecting");
		client.disconnect();
		server.stopListening();
	}

	[Fact]
	public void StoppingAServerWithAPendingAcceptLeavesTheProgramRunning() {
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
		Connect();
		Until("accepted");
		server.stopListening();
	}
}
