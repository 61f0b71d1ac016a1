using System.Collections.Concurrent;
using System.Net;
using System.Net.Sockets;
using Xunit;

static class Net {
	public static int FreePort() {
		var probe = new TcpListener(IPAddress.Loopback, 0);
		probe.Start();
		int port = ((IPEndPoint)probe.LocalEndpoint).Port;
		probe.Stop();
		return port;
	}

	public static T Next<T>(BlockingCollection<T> events) {
		T item;
		Assert.True(events.TryTake(out item, 10000), "no event within 10 s");
		return item;
	}
}
