using com.quavanex.catjsystem;
using com.quavanex.catjsystem.binarystream;
using com.quavanex.catjsystem.catjsyhttp;
using com.quavanex.catjwsinfra;
using com.quavanex.catjwsinfra.catjwsitools.model;
using com.quavanex.catjwsinfra.transport.soap;

namespace com.quavanex.catjwsinfra.transport.bin
{
	/// <summary>
	/// Server side of the binary transport.
	/// </summary>
	public class IWsServerTransportDsBinImpl:IWsServerTransport
	{
		private static CATTrace _trace = CATTrace.getTrace(typeof(IWsServerTransportDsBinImpl));

		/// <summary>
		/// Held statically, so it is shared by all instances.
		/// </summary>
		private static java.lang.Class _environmentClr = null;

		private static java.lang.reflect.Method _getErrorInfo;

	}
}
