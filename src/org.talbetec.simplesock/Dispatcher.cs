using System;
using System.Collections.Generic;
using System.Threading;

namespace org.talbetec.dispatching
{
/**
 * Hands the socket threads' events to the program: invoke queues a call and returns at once,
 * and once the dispatcher is started its own background thread runs the calls one at a time,
 * in the order they came.
 */
public static class Dispatcher {
	private static Queue<Action> calls = new Queue<Action>();
	private static Thread dispatchThread;
	private static bool started = false;

	public static void InitDispatcher() {
		lock (calls) {
			if (dispatchThread == null) {
				dispatchThread = new Thread(new ThreadStart(run));
				dispatchThread.IsBackground = true;
			}
		}
	}

	public static void StartDispatcher() {
		lock (calls) {
			if (!started) {
				started = true;
				dispatchThread.Start();
			}
		}
	}

	// The socket threads abort each other when a connection ends; a finally block is not
	// interrupted by Thread.Abort, so an abort never leaves the queue half changed.
	public static void invoke(Action call) {
		try {
		} finally {
			lock (calls) {
				calls.Enqueue(call);
				Monitor.Pulse(calls);
			}
		}
	}

	private static void run() {
		while (true) {
			Action call;
			lock (calls) {
				while (calls.Count == 0)
					Monitor.Wait(calls);
				call = calls.Dequeue();
			}
			call();
		}
	}
}

}
