using System.Collections.Concurrent;
using System.Text;
using org.talbetec.simplesock;
using Xunit;

public class UdpTests {
	private readonly BlockingCollection<string> events = new BlockingCollection<string>();

	public UdpTests() {
		SSClient.InitDispatcher();
	}

	private SSUdpClient Client(string name) {
		var client = new SSUdpClient();
		client.onDataReceived += (c, data, ip, port) => events.Add(name + " got " + Encoding.ASCII.GetString(data) + " from " + ip + ":" + port);
		client.onError += (c, code, message) => events.Add(name + " " + code);
		return client;
	}

	[Fact]
	public void DatagramsArriveWithTheSendersAddressAndPort() {
		SSUdpClient a = Client("a"), b = Client("b");
		a.startListening();
		b.startListening(Net.FreePort());
		b.sendData("127.0.0.1", a.getListenPort(), Encoding.ASCII.GetBytes("ping"));
		// The reported sender port is b's bound port, since b sends from the socket it listens on.
		Assert.Equal("a got ping from 127.0.0.1:" + b.getListenPort(), Net.Until(events, "a got"));
		// a is still listening, so a second start fails.
		a.startListening();
		Net.Until(events, "a SSE_ListenFailed");
		a.stop();
		b.stop();
	}

	[Fact]
	public void StoppingAClientWithAPendingReceiveLeavesTheProgramRunning() {
		Net.RunsToTheEnd("udp");
	}

	internal void StopClientsWithPendingReceives() {
		SSUdpClient a = Client("a"), b = Client("b");
		// Ten rounds reuse the same two clients; each stop() leaves a fresh socket that
		// startListening binds again to a new system-chosen port.
		for (int i = 0; i < 10; i++) {
			a.startListening();
			b.startListening();
			a.sendData("127.0.0.1", b.getListenPort(), Encoding.ASCII.GetBytes("ping"));
			Net.Until(events, "b got ping");
			b.sendData("127.0.0.1", a.getListenPort(), Encoding.ASCII.GetBytes("pong"));
			Net.Until(events, "a got pong");
			a.stop();
			b.stop();
		}
		// Stopped and started again while datagrams come in
		b.startListening();
		// Runs 500 rounds that each send 20 datagrams to a's current port and then stop a while
		// they may still be arriving.
		for (int i = 0; i < 500; i++) {
			a.startListening();
			for (int n = 0; n < 20; n++)
				b.sendData("127.0.0.1", a.getListenPort(), Encoding.ASCII.GetBytes("flood"));
			a.stop();
		}
		b.stop();
	}
}
