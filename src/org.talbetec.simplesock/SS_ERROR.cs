namespace org.talbetec.simplesock
{
	/// <summary>
	/// Socket error types.
	/// </summary>
	public enum SS_ERROR {
		SSE_ConnectionFailed,
		SSE_SendingWhileNotConnected,
		SSE_ListenFailed,
		SSE_AcceptAttemptWhileConnecting,
		SSE_ReceiveFailed,
		SSE_PortInUse
	}
}
