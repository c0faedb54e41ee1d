using System;

using com.ms.vjsharp.cor;
using com.ms.vjsharp.lang;

using com.quavanex.selveto.pprwebbrowser.exception;

using com.quavanex.selveto.ipdif;
using com.quavanex.selveto.ipdifcomimpl;

namespace com.quavanex.selveto.ipdwsimpl
{
    /// <summary>
    /// Summary description for IPDFactory.
    /// </summary>
    public class IPDFactory
    {
	    /// <summary>
	    /// Description of the method getConnector.
	    /// </summary>
	    /// <param name="impl"></param>
	    /// <param name="login"></param>
	    /// <param name="password"></param>
	    /// <returns></returns>
	    [JavaThrownExceptions("2;com/quavanex/selveto/pprwebbrowser/exception/PPRIPDException;com/quavanex/selveto/pprwebbrowser/exception/PPRIPDNoServerException;")]
        public static IPDConnector getConnector(System.String impl, System.String login, System.String password)
	    {
		    if (StringImpl.equalsIgnoreCase(impl, "com"))
			    return new IPDConnectorCOM(login, password);

		    throw new PPRIPDException("Unkown IPD Implementation specifier '" + impl + "'.");
	    }
    }
}
