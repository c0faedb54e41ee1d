/*
 * Implements the IIPDPPRServices contract with three operations, each of which only opens and
 * closes a profiler measurement and returns a status named NotImplemented. No connector or session
 * lookup happens, and none of the output holders is written.
 */
using System;

using com.quavanex.catjwsinfra.catjwsitype;
using com.quavanex.catjwsinfra;
using com.quavanex.pprgenericws;

using com.quavanex.selveto.pprwebbrowser.util;
using com.quavanex.selveto.ipdutilities;

namespace com.quavanex.selveto.ipdwsimpl
{
    [com.ms.vjsharp.cor.JavaInterfaces("1;com/quavanex/selveto/ipdwsdef/IIPDPPRServices;")]
    public class IPDPPRServices : com.quavanex.selveto.ipdwsimpl.IPDWebServicesBase, com.quavanex.selveto.ipdwsdef.IIPDPPRServices
    {
	    private static bool versionInfoWritten;

	    /// <summary>
	    /// Description of the method getClassDefinition.
	    /// </summary>
	    /// <param name="iSessionId"></param>
	    /// <param name="iClassId"></param>
	    /// <param name="oClassDefinition"></param>
	    /// <returns></returns>
	    [com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjwsinfra/CATServiceException;")]
        public virtual com.quavanex.pprgenericws.Status getClassDefinition(com.quavanex.catjwsinfra.SessionToken iSessionId, com.quavanex.pprgenericws.ClassIdentifier iClassId, com.quavanex.catjwsinfra.catjwsitype.ReplicaHolder oClassDefinition)
	    {
		    // The token string is parsed with Convert.ToInt32 only to key the measurement; a token
		    // that is not a decimal number makes this line throw before the measurement opens.
		    long api = WebServiceProfiler.getInstance().beginWSMeasurement(System.Convert.ToInt32(iSessionId.getSessionId()), "IPDPPRServices.getClassDefinition"); 
            com.quavanex.pprgenericws.Status status = new com.quavanex.pprgenericws.Status("NotImplemented");
            // The measurement is closed straight away, without a try/finally, since nothing
            // between begin and end can throw.
            WebServiceProfiler.getInstance().endWSMeasurement(System.Convert.ToInt32(iSessionId.getSessionId()), api, status.Equals(Constants.STATUS_OK));
		    return status;
	    }

	    /// <summary>
	    /// Description of the method getDocumentURL.
	    /// </summary>
	    /// <param name="iSessionId"></param>
	    /// <param name="iObjectIdentifier"></param>
	    /// <param name="oDocumentURL"></param>
	    /// <returns></returns>
	    [com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjwsinfra/CATServiceException;")]
        public virtual com.quavanex.pprgenericws.Status getDocumentURL(com.quavanex.catjwsinfra.SessionToken iSessionId, com.quavanex.pprgenericws.Identifier iObjectIdentifier, com.quavanex.catjwsinfra.catjwsitype.StringHolder oDocumentURL)
	    {
		    long api = WebServiceProfiler.getInstance().beginWSMeasurement(System.Convert.ToInt32(iSessionId.getSessionId()), "IPDPPRServices.getDocumentURL");
            com.quavanex.pprgenericws.Status status = new com.quavanex.pprgenericws.Status("NotImplemented");
		    WebServiceProfiler.getInstance().endWSMeasurement(System.Convert.ToInt32(iSessionId.getSessionId()), api, status.Equals(Constants.STATUS_OK));
		    return status;
	    }

	    /// <summary>
	    /// Description of the method getUserInformation.
	    /// </summary>
	    /// <param name="iUserIdentity"></param>
	    /// <param name="oUserEnvironment"></param>
	    /// <returns></returns>
	    [com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjwsinfra/CATServiceException;")]
        public virtual com.quavanex.pprgenericws.Status getUserInformation(com.quavanex.pprgenericws.UserNamePassword iUserIdentity, com.quavanex.catjwsinfra.catjwsitype.ReplicaHolder oUserEnvironment)
	    {
		    // Client id -1 is used because this call takes a user identity rather than a session
		    // token.
		    long api = WebServiceProfiler.getInstance().beginWSMeasurement(-1, "IPDPPRServices.getUserInformation");
		    com.quavanex.pprgenericws.Status status = new com.quavanex.pprgenericws.Status("NotImplemented");
		    WebServiceProfiler.getInstance().endWSMeasurement(-1, api, status.Equals(Constants.STATUS_OK));
		    return status;
	    }
    }
}
