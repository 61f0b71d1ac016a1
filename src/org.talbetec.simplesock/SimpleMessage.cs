/*
 * A message type built from an integer id, sent by SimpleMessageClient.
 */
namespace org.talbetec.simplesock
{
internal class SimpleMessage
{
	public SimpleMessage(int messageId)
	{
		
	}
	
	
}

}
