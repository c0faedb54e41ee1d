using com.ms.vjsharp.@lang;
using java.lang;

namespace com.quavanex.catjwsinfra
{
	public partial class CATServiceException
	{
		/// <summary>
		/// Sets code and arguments and builds the message: the catalog name and the code, followed
		/// by one "/p" placeholder per argument that formatMessage fills in, e.g. code 101 with
		/// {"urn:X"} in "CATJWSInfra" gives "CATJWSInfra.101 urn:X".
		/// </summary>
		private void generateError(int iCode, string[] iArgs, string iCatalogName)
		{
			_errorCode = iCode;
			_errorArgs = iArgs;
			StringBuffer text = new StringBuffer(iCatalogName + "." + iCode);
			for (int i = 0; iArgs != null && i < iArgs.Length; i++)
				text.append(" /p" + (i + 1));
			_errorMessage = formatMessage(text.ToString(), iArgs);
			if (_monitor != null && _monitor.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
				_monitor.traceText("CATServiceException: " + _errorMessage);
		}
	}
}
