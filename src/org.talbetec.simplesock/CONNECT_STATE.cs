namespace org.talbetec.simplesock
{
	/// <summary>
	/// Client connection state
	/// </summary>
	public enum CONNECT_STATE {
		CS_Disconnected,
		CS_Connecting,
		CS_Connected
	}
}
