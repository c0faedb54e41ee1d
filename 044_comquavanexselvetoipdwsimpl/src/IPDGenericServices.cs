/*
 * Exposes the generic PPR web-service operations over a connector-backed session. sessionLogin
 * creates a connector through IPDFactory and stores it in a session table under a token holding
 * the connector's client id. The other session methods fetch that connector again by token,
 * usually hand the work to IPDPPRServicesImpl, and rely on sessionLogout to remove it. Each method
 * opens a WebServiceProfiler measurement before its work and closes it in a finally block, passing
 * as the success flag the result of comparing status with Constants.STATUS_OK. PPR exceptions are
 * logged and turned into service exceptions with toCSE, and a few operations only report
 * NotImplemented or throw.
 */
using System;

using com.ms.vjsharp.cor;
using com.ms.vjsharp.lang;

using com.quavanex.catjsystem;
using com.quavanex.catjsystem.catjsyreplica;
using com.quavanex.catjwsinfra;
using com.quavanex.catjwsinfra.catjwsitype;
using com.quavanex.pprgenericws;

using com.quavanex.selveto.pprwebbrowser.exception;
using com.quavanex.selveto.pprwebbrowser.ipd;
using com.quavanex.selveto.pprwebbrowser.util;

using com.quavanex.selveto.ipdif;
using com.quavanex.selveto.ipdutilities;

namespace com.quavanex.selveto.ipdwsimpl
{
    [JavaInterfaces("1;com/quavanex/pprgenericws/IPPRGenericServices2;")]
    public partial class IPDGenericServices : com.quavanex.selveto.ipdwsimpl.IPDWebServicesBase, com.quavanex.pprgenericws.IPPRGenericServices2
    {
	    /// <summary>
	    /// Description of the method getUserInformation.
	    /// </summary>
	    /// <param name="iUserIdentity"></param>
	    /// <param name="oUserEnvironment"></param>
	    /// <returns></returns>
	    [JavaThrownExceptions("1;com/quavanex/catjwsinfra/CATServiceException;")]
        public virtual com.quavanex.pprgenericws.Status getUserInformation(com.quavanex.pprgenericws.UserNamePassword iUserIdentity, com.quavanex.catjwsinfra.catjwsitype.ReplicaHolder oUserEnvironment)
	    {
		    // Client id -1 is used because there is no session before login; the method builds
		    // only a status named NotImplemented and writes nothing into oUserEnvironment.
		    long api = WebServiceProfiler.getInstance().beginWSMeasurement(-1, "IPDGenericServices.getUserInformation");
            com.quavanex.pprgenericws.Status status = new com.quavanex.pprgenericws.Status("NotImplemented");
		    try
		    {
			    return status;
		    }
		    finally
		    {
			    // The finally block closes the measurement even though the try block returns at
			    // once.
			    WebServiceProfiler.getInstance().endWSMeasurement(-1, api, status.Equals(Constants.STATUS_OK));
		    }
	    }

	    /// <summary>
	    /// Description of the method sessionLogin.
	    /// </summary>
	    /// <param name="iUserIdentity"></param>
	    /// <param name="iSelectedEnvironment"></param>
	    /// <param name="oSessionToken"></param>
	    /// <returns></returns>
	    [JavaThrownExceptions("1;com/quavanex/catjwsinfra/CATServiceException;")]
        public virtual com.quavanex.pprgenericws.Status sessionLogin(com.quavanex.pprgenericws.UserNamePassword iUserIdentity, com.quavanex.catjsystem.catjsyreplica.Replica iSelectedEnvironment, com.quavanex.catjwsinfra.SessionTokenHolder oSessionToken)
	    {
		    // The console message is printed only when neither trace is activated, so with either
		    // trace on, the trace lines below are the only record.
		    if (!_trace.isActivated() && !_datatrace.isActivated())
			    Console.WriteLine("WebService method 'sessionLogin' entered.");

		    long api = WebServiceProfiler.getInstance().beginWSMeasurement(-1, "IPDGenericServices.sessionLogin");
            // Starts as "-1" so that, if the connector cannot be created, int.Parse in the finally
            // block still gets a number and the failed login is measured under client id -1.
            System.String sClientId = "-1";
            // Stays STATUS_FAIL unless every step in the try block completes, and that is what the
            // profiler's success flag reads.
            com.quavanex.pprgenericws.Status status = Constants.STATUS_FAIL;

		    // Only the user name is logged; the password goes straight to the connector.
		    IPDPPRServicesUtil.logAttribute(_datatrace, "user", iUserIdentity.getUserName());

		    // The IpdImpl environment value, which defaults to "com", picks the connector kind;
		    // IPDFactory accepts only "com" in any letter case and throws PPRIPDException for
		    // anything else, which the catch below converts.
		    try
		    {
                // create the IPD (CAA or COM) from the preference.
                IPDConnector ipdConnector = IPDFactory.getConnector(CATSession.getCurrentSession().getEnv().getValue("IpdImpl", "com"), iUserIdentity._UserName, iUserIdentity.getUserPassword());

			    // The client id becomes the session identity: for client id 42 the token string is
			    // "42", and later calls turn it back into 42 with Convert.ToInt32 to key their
			    // measurements.
			    int iClientId = ipdConnector.getClientId();
			    _datatrace.println("  ipd connector for <" + iClientId + "> created");

			    // Set the client id as session token string
			    sClientId = System.Convert.ToString(iClientId);

			    // The token is handed to the caller through the holder and also used as the key
			    // under which the connector is stored; later methods pass this token to
			    // getIPDConnectorCatEx to get the connector back.
			    com.quavanex.catjwsinfra.SessionToken sessionId = new com.quavanex.catjwsinfra.SessionToken(sClientId);
			    oSessionToken.setValue(sessionId);
			    _datatrace.println("  session token for <" + iClientId + "> created");

			    // Store the connector session for future use
				IPDPPRServicesUtil.setIPDConnector(sessionId, ipdConnector);

			    _datatrace.println("  connector for <" + iClientId + "> added to the session table");

			    // Set only after the connector is stored, so a login that returns STATUS_OK has
			    // registered its connector.
			    status = Constants.STATUS_OK;
			}
		    catch (PPRIPDException pe)
		    {

			    // Logged first, then converted by toCSE so the caller gets the declared service
			    // exception; status is still STATUS_FAIL, so the measurement is closed as a
			    // failure.
			    IPDPPRServicesUtil.logException(pe);
			    throw pe.toCSE();
		    }
		    finally 
		    {
			    // After a failure, sClientId can still be "-1" or can already hold the real client
			    // id, depending on which step threw.
			    WebServiceProfiler.getInstance().endWSMeasurement(int.Parse(sClientId), api, status.Equals(Constants.STATUS_OK));
		    }

		    return status;
	    }

	    /// <summary>
	    /// Description of the method sessionLogout.
	    /// </summary>
	    /// <param name="iSessionId"></param>
	    /// <returns></returns>
	    [JavaThrownExceptions("1;com/quavanex/catjwsinfra/CATServiceException;")]
        public virtual com.quavanex.pprgenericws.Status sessionLogout(com.quavanex.catjwsinfra.SessionToken iSessionId)
	    {
		    // The connector is looked up before the measurement opens because its client id keys
		    // the measurement; if the lookup throws, no measurement has been started.
		    IPDConnector connector = IPDPPRServicesUtil.getIPDConnectorCatEx(iSessionId);

		    long api = WebServiceProfiler.getInstance().beginWSMeasurement(connector.getClientId(), "IPDGenericServices.sessionLogout");
            com.quavanex.pprgenericws.Status status = Constants.STATUS_FAIL;

		    IPDPPRServicesUtil.logAttribute(_datatrace, "sessionid", iSessionId.getSessionId());

		    try
		    {
			    // Removing the connector from the session table leaves the local reference intact,
			    // and the finally block still uses it for the client id and the performance data.
			    IPDPPRServicesUtil.removeIPDConnector(iSessionId);

			    status = Constants.STATUS_OK;
		    }
		    catch (PPRIPDException oe)
		    {

			    IPDPPRServicesUtil.logException(oe);
			    // Each PPR exception type is logged and converted with toCSE, and status stays
			    // STATUS_FAIL for the profiler.
			    throw oe.toCSE();
		    }
		    catch (PPRSessionException se)
		    {

			    IPDPPRServicesUtil.logException(se);
			    throw se.toCSE();
		    }
		    finally 
		    {
			    WebServiceProfiler.getInstance().endWSMeasurement(connector.getClientId(), api, status.Equals(Constants.STATUS_OK));
			    // Performance data is printed after every logout attempt; a PPRSessionException
			    // here is converted and thrown from the finally block, which in C# replaces any
			    // exception already leaving the try block.
			    try
			    {
				    IPDPPRServicesUtil.printPerfData(connector);
			    }
			    catch (PPRSessionException se)
			    {

				    IPDPPRServicesUtil.logException(se);
				    throw se.toCSE();
			    }
		    }

		    return status;
	    }

	    /// <summary>
	    /// Description of the method getPackagesDefinition.
	    /// </summary>
	    /// <param name="iSessionId"></param>
	    /// <param name="oPackages"></param>
	    /// <returns></returns>
	    [JavaThrownExceptions("1;com/quavanex/catjwsinfra/CATServiceException;")]
        public virtual com.quavanex.pprgenericws.Status getPackagesDefinition(com.quavanex.catjwsinfra.SessionToken iSessionId, com.quavanex.pprgenericws.PackageDefinitionArrayHolder oPackages)
	    {
		    // The connector is fetched before the measurement opens, so a failed lookup is not
		    // measured.
		    IPDConnector connector = IPDPPRServicesUtil.getIPDConnectorCatEx(iSessionId);

		    // This measurement is keyed by parsing the token string instead of asking the
		    // connector; for tokens made by sessionLogin, both give the same client id.
		    long api = WebServiceProfiler.getInstance().beginWSMeasurement(System.Convert.ToInt32(iSessionId.getSessionId()), "IPDGenericServices.getPackagesDefinition");
            com.quavanex.pprgenericws.Status status = Constants.STATUS_FAIL;

		    try
		    {
			    // Status comes from the delegate; if the delegate throws, status stays STATUS_FAIL
			    // and the exception is not caught here.
			    status = IPDPPRServicesImpl.getPackagesDefinitionInternal(connector, oPackages);
		    }
		    finally 
		    {
			    WebServiceProfiler.getInstance().endWSMeasurement(System.Convert.ToInt32(iSessionId.getSessionId()), api, status.Equals(Constants.STATUS_OK));
		    }

		    return status;
	    }

	    /// <summary>
	    /// Description of the method getClassesShortDefinition.
	    /// </summary>
	    /// <param name="iSessionId"></param>
	    /// <param name="iPackages[]"></param>
	    /// <param name="oTypes"></param>
	    /// <returns></returns>
	    [JavaThrownExceptions("1;com/quavanex/catjwsinfra/CATServiceException;")]
        public virtual com.quavanex.pprgenericws.Status getClassesShortDefinition(com.quavanex.catjwsinfra.SessionToken iSessionId, com.quavanex.pprgenericws.PackageIdentifier[] iPackages, com.quavanex.pprgenericws.ClassIdentifierArrayHolder oTypes)
	    {
		    IPDConnector connector = IPDPPRServicesUtil.getIPDConnectorCatEx(iSessionId);

		    long api = WebServiceProfiler.getInstance().beginWSMeasurement(System.Convert.ToInt32(iSessionId.getSessionId()), "IPDGenericServices.getClassesShortDefinition");
		    // The package identifiers are logged after the measurement opens, so the logging time
		    // counts toward the measured call.
		    IPDPPRServicesUtil.logPackageIdentifiers(_datatrace, iPackages);
            com.quavanex.pprgenericws.Status status = Constants.STATUS_FAIL;

		    try
		    {
			    // Same pattern as getPackagesDefinition: the delegate's status is returned, and
			    // status stays STATUS_FAIL if the delegate throws.
			    status = IPDPPRServicesImpl.getClassesShortDefinitionInternal(connector, iPackages, oTypes);
		    }
		    finally 
		    {
			    WebServiceProfiler.getInstance().endWSMeasurement(System.Convert.ToInt32(iSessionId.getSessionId()), api, status.Equals(Constants.STATUS_OK));
		    }

		    return status;
	    }

	    /// <summary>
	    /// Description of the method getClassDefinition.
	    /// </summary>
	    /// <param name="iSessionId"></param>
	    /// <param name="iClassId"></param>
	    /// <param name="oClassDefinition"></param>
	    /// <returns></returns>
	    [JavaThrownExceptions("1;com/quavanex/catjwsinfra/CATServiceException;")]
        public virtual com.quavanex.pprgenericws.Status getClassDefinition(com.quavanex.catjwsinfra.SessionToken iSessionId, com.quavanex.pprgenericws.ClassIdentifier iClassId, com.quavanex.catjwsinfra.catjwsitype.ReplicaHolder oClassDefinition)
	    {
            // No connector is looked up here; the class definition is built locally from the class
            // id alone.
            com.quavanex.pprgenericws.Status status = Constants.STATUS_FAIL;

		    long api = WebServiceProfiler.getInstance().beginWSMeasurement(System.Convert.ToInt32(iSessionId.getSessionId()), "IPDGenericServices.getClassDefinition");
		    IPDPPRServicesUtil.logAttribute(_datatrace, "classID", StringImpl.createString(iClassId.getID()));
		    try
		    {

			    // A new Replica is placed in the output holder first, and IPDReplica wraps the
			    // value read back from that holder, so whatever is built through localEnv lands in
			    // what the caller receives.
			    oClassDefinition.setValue(new Replica("GET_CLASSDEF"));
			    IPDReplica localEnv = new IPDReplica(oClassDefinition.getValue());
                // The class definition is created with an empty name and then renamed to the class
                // id string; for an id whose string is Part, the caller gets class Part with the
                // single String attribute "name".
                com.quavanex.catjsystem.catjsyreplica.ClassDef clsDef = localEnv.createClassDef("");
			    System.String name = StringImpl.createString(iClassId.getID());
			    clsDef.setName(name);

                com.quavanex.catjsystem.catjsyreplica.AttributeDef attrDef = new com.quavanex.catjsystem.catjsyreplica.AttributeDef("name", com.quavanex.catjsystem.catjsyreplica.AttributeType.String);
			    clsDef.getAttributes().add(attrDef);

			    // Status becomes STATUS_OK only if every construction step above completed.
			    status = Constants.STATUS_OK;
		    }
		    finally 
		    {
			    WebServiceProfiler.getInstance().endWSMeasurement(System.Convert.ToInt32(iSessionId.getSessionId()), api, status.Equals(Constants.STATUS_OK));
		    }
		    return status;
	    }

	    /// <summary>
	    /// Description of the method getAttributesDefinition.
	    /// </summary>
	    /// <param name="iSessionId"></param>
	    /// <param name="iType"></param>
	    /// <param name="iExtensions[]"></param>
	    /// <param name="iModeClause"></param>
	    /// <param name="oAttributes"></param>
	    /// <returns></returns>
	    [JavaThrownExceptions("1;com/quavanex/catjwsinfra/CATServiceException;")]
        public virtual com.quavanex.pprgenericws.Status getAttributesDefinition(com.quavanex.catjwsinfra.SessionToken iSessionId, com.quavanex.pprgenericws.ClassIdentifier iType, com.quavanex.pprgenericws.ClassIdentifier[] iExtensions, com.quavanex.pprgenericws.ModeClause iModeClause, com.quavanex.catjwsinfra.catjwsitype.ReplicaHolder oAttributes)
	    {
		    // Both the connector and the type cache for this session are fetched by token before
		    // the measurement opens.
		    IPDConnector connector = IPDPPRServicesUtil.getIPDConnectorCatEx(iSessionId);
		    IPDTypeCache typeCache = IPDPPRServicesUtil.getIPDTypeCacheCatEx(iSessionId);

		    long api = WebServiceProfiler.getInstance().beginWSMeasurement(connector.getClientId(), "IPDGenericServices.getAttributesDefinition");
            // Here status starts at STATUS_OK and is not reassigned anywhere in this method.
            com.quavanex.pprgenericws.Status status = Constants.STATUS_OK;

		    IPDPPRServicesUtil.logClassIdentifier(_datatrace, iType);
		    IPDPPRServicesUtil.logModeClause(_datatrace, iModeClause);
		    try
		    {
			    oAttributes.setValue(new Replica("GET_ATTRDEF"));
			    IPDReplica localEnv = new IPDReplica(oAttributes.getValue());

                // The order is fixed: attribute definitions for the type and its extensions are
                // written into localEnv first, and addAttributeProperties then adds properties for
                // the type id into the same replica.
                IPDPPRServicesImpl.getAttributesDefinitionInternal(connector, typeCache, iType, iExtensions, iModeClause, localEnv);
                IPDPPRServicesImpl.addAttributeProperties(connector, StringImpl.createString(iType.getID()), iModeClause, localEnv, false);
		    }
		    catch (PPRIPDException ipde)
		    {

			    // PPRIPDException and PPRReplicaAttributeNotFoundException are each logged and
			    // converted with toCSE.
			    IPDPPRServicesUtil.logException(ipde);
			    throw ipde.toCSE();
		    }
		    catch (PPRReplicaAttributeNotFoundException enfe)
		    {

			    IPDPPRServicesUtil.logException(enfe);
			    throw enfe.toCSE();
		    }
		    finally 
		    {
			    WebServiceProfiler.getInstance().endWSMeasurement(connector.getClientId(), api, status.Equals(Constants.STATUS_OK));
		    }

		    return status;
	    }

	    /// <summary>
	    /// Description of the method getDocumentStream.
	    /// </summary>
	    /// <param name="iSessionId"></param>
	    /// <param name="iObjectIdentifier"></param>
	    /// <param name="oStreamedDocument"></param>
	    /// <returns>status</returns>
	    [JavaThrownExceptions("1;com/quavanex/catjwsinfra/CATServiceException;")]
        public virtual com.quavanex.pprgenericws.Status getDocumentStream(com.quavanex.catjwsinfra.SessionToken iSessionId, com.quavanex.pprgenericws.Identifier iObjectIdentifier, com.quavanex.catjwsinfra.catjwsitype.ReplicaHolder oStreamedDocument)
	    {
		    // The try block always throws the not-implemented CATServiceException; the finally
		    // block still closes the measurement, and nothing is written to oStreamedDocument.
		    long api = WebServiceProfiler.getInstance().beginWSMeasurement(System.Convert.ToInt32(iSessionId.getSessionId()), "IPDGenericServices.getDocumentStream");
            com.quavanex.pprgenericws.Status status = Constants.STATUS_OK;
		    try
		    {
			    throw new CATServiceException(PPRGenericWSErrorConstants.NOT_IMPLEMENTED_IN_SERVER, "PPRGenericWS");
		    }
		    finally 
		    {
			    WebServiceProfiler.getInstance().endWSMeasurement(System.Convert.ToInt32(iSessionId.getSessionId()), api, status.Equals(Constants.STATUS_OK));
		    }
	    }

	    /// <summary>
	    /// Description of the method getDocumentStream1.
	    /// </summary>
	    /// <param name="iSessionId"></param>
	    /// <param name="iObjectIdentifier"></param>
	    /// <param name="oMime"></param>
	    /// <param name="oStreamedDocument"></param>
	    /// <returns></returns>
	    [JavaThrownExceptions("1;com/quavanex/catjwsinfra/CATServiceException;")]
        public virtual com.quavanex.pprgenericws.Status getDocumentStream1(com.quavanex.catjwsinfra.SessionToken iSessionId, com.quavanex.pprgenericws.Identifier iObjectIdentifier, com.quavanex.pprgenericws.MimeInfoHolder oMime, com.quavanex.catjwsinfra.catjwsitype.ReplicaHolder oStreamedDocument)
	    {
		    IPDConnector connector = IPDPPRServicesUtil.getIPDConnectorCatEx(iSessionId);

		    long api = WebServiceProfiler.getInstance().beginWSMeasurement(System.Convert.ToInt32(iSessionId.getSessionId()), "IPDGenericServices.getDocumentStream1");
            com.quavanex.pprgenericws.Status status = Constants.STATUS_OK;

		    try
		    {
			    // The delegate fills both oMime and oStreamedDocument from the object identifier
			    // by way of the session's connector.
			    IPDPPRServicesImpl.getDocumentStream1Internal(connector, iObjectIdentifier, oMime, oStreamedDocument);
		    }
		    catch (java.io.FileNotFoundException fe)
		    {
			    // Java IO exceptions are wrapped in CATServiceException without logging, while the
			    // PPR exceptions below are logged first; FileNotFoundException is caught before
			    // IOException because it derives from it, and C# rejects a catch for a derived
			    // type placed after one for its base type.
			    throw new CATServiceException(fe);
		    }
		    catch (java.io.IOException e)
		    {
			    throw new CATServiceException(e);
		    }
		    catch (PPRReplicaAttributeNotFoundException enfe)
		    {

			    IPDPPRServicesUtil.logException(enfe);
			    throw enfe.toCSE();
		    }
		    catch (PPRIPDException ipdPPRServiceException)
		    {

			    IPDPPRServicesUtil.logException(ipdPPRServiceException);
			    throw ipdPPRServiceException.toCSE();
		    }
		    finally 
		    {
			    WebServiceProfiler.getInstance().endWSMeasurement(System.Convert.ToInt32(iSessionId.getSessionId()), api, status.Equals(Constants.STATUS_OK));
		    }

            return status;
        }

	    /// <summary>
	    /// Description of the method getDocumentURL.
	    /// </summary>
	    /// <param name="iSessionId"></param>
	    /// <param name="iObjectIdentifier"></param>
	    /// <param name="oDocumentURL"></param>
	    /// <returns></returns>
	    [JavaThrownExceptions("1;com/quavanex/catjwsinfra/CATServiceException;")]
        public virtual  com.quavanex.pprgenericws.Status getDocumentURL(com.quavanex.catjwsinfra.SessionToken iSessionId, com.quavanex.pprgenericws.Identifier iObjectIdentifier, com.quavanex.catjwsinfra.catjwsitype.StringHolder oDocumentURL)
	    {
		    long api = WebServiceProfiler.getInstance().beginWSMeasurement(System.Convert.ToInt32(iSessionId.getSessionId()), "IPDGenericServices.getDocumentURL");
            com.quavanex.pprgenericws.Status status = Constants.STATUS_OK;
		    try
		    {
			    // Like getDocumentStream, this always throws the not-implemented
			    // CATServiceException after opening a measurement, which the finally block closes.
			    throw new CATServiceException(PPRGenericWSErrorConstants.NOT_IMPLEMENTED_IN_SERVER, "PPRGenericWS");
		    }
		    finally 
		    {
			    WebServiceProfiler.getInstance().endWSMeasurement(System.Convert.ToInt32(iSessionId.getSessionId()), api, status.Equals(Constants.STATUS_OK));
		    }
	    }
    }
}
