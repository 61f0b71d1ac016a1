using System;
using System.Diagnostics;
using System.IO;
using System.Collections.Concurrent;
using System.Collections.Generic;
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

	/** Runs a command and fails the test where it does not exit with 0. */
	public static void Run(string file, string arguments, string folder) {
		var start = new ProcessStartInfo(file, arguments);
		start.WorkingDirectory = folder;
		start.UseShellExecute = false;
		start.RedirectStandardError = true;
		using (var program = Process.Start(start)) {
			string errors = program.StandardError.ReadToEnd();
			Assert.True(program.WaitForExit(60000), file + " still running after 60 s");
			Assert.True(program.ExitCode == 0, file + " exit code " + program.ExitCode + ": " + errors);
		}
	}

	/**
	 * Runs one of Program's scenarios in a program of its own, which ends with an error where a
	 * thread ends with an exception; the test host would keep running.
	 */
	public static void RunsToTheEnd(string scenario) {
		string exe = new Uri(typeof(Net).Assembly.CodeBase).LocalPath;
		Run("mono", "\"" + exe + "\" " + scenario, Path.GetDirectoryName(exe));
	}

	/** Takes events until one starting with each prefix has come, in any order, and returns the last. */
	public static string Until(BlockingCollection<string> events, params string[] prefixes) {
		var waiting = new List<string>(prefixes);
		string item, skipped = "";
		while (events.TryTake(out item, 10000)) {
			int found = waiting.FindIndex(prefix => item.StartsWith(prefix));
			if (found < 0) {
				skipped += item + "; ";
			} else {
				waiting.RemoveAt(found);
				if (waiting.Count == 0)
					return item;
			}
		}
		throw new Xunit.Sdk.XunitException("no " + string.Join(", ", waiting) + " within 10 s, after: " + skipped);
	}
}
