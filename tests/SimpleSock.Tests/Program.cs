using System.Threading;

/** The scenarios that Net.RunsToTheEnd runs in a program of their own. */
static class Program {
	static void Main(string[] args) {
		if (args[0] == "server")
			new TcpTests().StopServerWithPendingAccepts();
		else if (args[0] == "tls")
			new TlsTests().CloseConnectionsFromEitherSide();
		else
			new UdpTests().StopClientsWithPendingReceives();
		Thread.Sleep(500);
	}
}
