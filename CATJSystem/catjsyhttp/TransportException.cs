// Part of the maker's framework (com.quavanex.catjsystem.catjsyhttp), used by 016/038.
namespace com.quavanex.catjsystem.catjsyhttp
{
	/// <summary>A request that could not be sent, answered or read; getCause gives the underlying failure.</summary>
	public class TransportException : java.lang.Exception
	{
		public TransportException(string message) : base(message) { }
		public TransportException(string message, java.lang.Throwable cause) : base(message, cause) { }
	}
}
