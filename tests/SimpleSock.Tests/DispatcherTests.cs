/*
 * Connects a client to a local server and checks that its two state changes and its connected
 * event arrive in that order, all on one thread other than the test's. Parallel test runs are
 * turned off for the whole assembly.
 */
using System.Collections.Concurrent;
using System.Threading;
using org.talbetec.simplesock;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

public class DispatcherTests {
	[Fact]
	public void ConnectEventsArriveInOrderOnTheDispatcherThread() {
		SSClient.InitDispatcher();
		var events = new BlockingCollection<string>();
		var server = new SSServer();
		int port = Net.FreePort();
		server.listen(port);
		var client = new StringClient();
		client.onStateChange += (s, st) => events.Add(st + " " + Thread.CurrentThread.ManagedThreadId);
		client.onConnected += s => events.Add("connected " + Thread.CurrentThread.ManagedThreadId);
		client.connect("127.0.0.1", port, false);

		// An empty prefix matches any event, so each call takes the next one.
		string first = Net.Until(events, ""), second = Net.Until(events, ""), third = Net.Until(events, "");
		string thread = first.Split(' ')[1];
		Assert.Equal("CS_Connecting " + thread, first);
		Assert.Equal("CS_Connected " + thread, second);
		Assert.Equal("connected " + thread, third);
		Assert.NotEqual(Thread.CurrentThread.ManagedThreadId.ToString(), thread);
		client.disconnect();
		server.stopListening();
	}
}
