/*
 * Tests the secured mode of SSClient, created with true, against a server that reads sskey.pfx
 * from the library's folder. A self-signed localhost certificate is made with openssl once and
 * added to the user's trust store with cert-sync. Each test instance writes that certificate
 * beside the library, listens on a fresh port and records events as texts in a queue.
 */
using System;
using System.Collections.Concurrent;
using System.IO;
using System.Text;
using org.talbetec.simplesock;
using Xunit;

public class TlsTests {
	private readonly BlockingCollection<string> events = new BlockingCollection<string>();
	private readonly SSServer server = new SSServer();
	private readonly int port = Net.FreePort();
	private SSClient served;

	public TlsTests() {
		SSClient.InitDispatcher();
		server.onIncomingConnection += (s, tcp) => {
			served = new SSClient(true);
			served.onDataReceived += (c, data) => events.Add("served got " + Encoding.ASCII.GetString(data));
			// An accept that throws is recorded as an accept failed event rather than escaping the
			// handler, so a test can wait for it.
			try {
				served.accept(tcp);
				events.Add("accepted");
			} catch (Exception e) {
				events.Add("accept failed " + e.Message);
			}
		};
		server.listen(port);
		Serve(trusted);
	}

	/** Made and trusted once; each test starts by serving it. */
	private static readonly byte[] trusted = Certificate(true);

	/** Makes a self-signed certificate for CN=localhost and returns its sskey.pfx. */
	private static byte[] Certificate(bool trust) {
		// The random GUID names both the temporary folder and the certificate's organization.
		string name = Guid.NewGuid().ToString(), folder = Path.Combine(Path.GetTempPath(), name);
		Directory.CreateDirectory(folder);
		// A subject of its own, so that the trust store never holds another certificate of that name
		Net.Run("openssl", "req -x509 -newkey rsa:2048 -nodes -days 2 -subj /CN=localhost/O=" + name + " -keyout key.pem -out cert.pem", folder);
		Net.Run("openssl", "pkcs12 -export -in cert.pem -inkey key.pem -out sskey.pfx -passout pass:<pfx-password> -certpbe PBE-SHA1-3DES -keypbe PBE-SHA1-3DES -macalg sha1", folder);
		// Only the shared certificate is trusted, so one from Certificate(false) stays unknown to
		// clients.
		if (trust)
			Net.Run("cert-sync", "--user cert.pem", folder);
		byte[] pfx = File.ReadAllBytes(Path.Combine(folder, "sskey.pfx"));
		Directory.Delete(folder, true);
		return pfx;
	}

	/** Puts the certificate where accept reads it, beside the library. */
	private static void Serve(byte[] pfx) {
		File.WriteAllBytes(Path.Combine(Path.GetDirectoryName(typeof(SSClient).Assembly.Location), "sskey.pfx"), pfx);
	}

	private SSClient Connect() {
		var client = new SSClient(true);
		client.onConnected += c => events.Add("connected");
		client.onDataReceived += (c, data) => events.Add("client got " + Encoding.ASCII.GetString(data));
		client.onError += (c, code, message) => events.Add("client " + code);
		// Connects by the name localhost, which matches the certificate's CN.
		client.connect("localhost", port, false);
		return client;
	}

	[Fact]
	public void SslAcceptAndConnectTalkBothWays() {
		var client = Connect();
		Net.Until(events, "connected", "accepted");
		client.send(Encoding.ASCII.GetBytes("secret"));
		Assert.Equal("served got secret", Net.Until(events, "served got"));
		served.send(Encoding.ASCII.GetBytes("answer"));
		Assert.Equal("client got answer", Net.Until(events, "client got"));
		client.disconnect();
		server.stopListening();
	}

	[Fact]
	public void SslAcceptTakesAClientThatOffersOnlyTls12() {
		var tcp = new System.Net.Sockets.TcpClient("127.0.0.1", port);
		var tls = new System.Net.Security.SslStream(tcp.GetStream());
		// Uses a plain SslStream limited to TLS 1.2, without revocation checks; the call throws,
		// failing the test, if the handshake does not complete.
		tls.AuthenticateAsClient("localhost", null, System.Security.Authentication.SslProtocols.Tls12, false);
		Net.Until(events, "accepted");
		tcp.Close();
		server.stopListening();
	}

	[Fact]
	public void SslConnectRefusesAServerCertificateThatIsNotTrusted() {
		// Overwrites the served file with an untrusted certificate for this test only; the next
		// instance serves the trusted one again.
		Serve(Certificate(false));
		var client = Connect();
		// Waits for both sides' failures in either order, then checks that the client fell back to
		// disconnected.
		Net.Until(events, "client SSE_ConnectionFailed", "accept failed");
		Assert.Equal(CONNECT_STATE.CS_Disconnected, client.getConnectionState());
		server.stopListening();
	}

	[Fact]
	public void ClosingSslConnectionsFromEitherSideLeavesTheProgramRunning() {
		Net.RunsToTheEnd("tls");
	}

	internal void CloseConnectionsFromEitherSide() {
		// Runs six rounds of ping and pong, with the client closing on even rounds and the served
		// side on odd ones.
		for (int i = 0; i < 6; i++) {
			var client = Connect();
			Net.Until(events, "connected", "accepted");
			client.send(Encoding.ASCII.GetBytes("ping"));
			Net.Until(events, "served got ping");
			served.send(Encoding.ASCII.GetBytes("pong"));
			Net.Until(events, "client got pong");
			(i % 2 == 0 ? client : served).disconnect();
		}
		server.stopListening();
	}
}
