/*
 * Manages one client session with the IPD server over COM: login finds or starts a pooling server,
 * opens a connection, registers the user and returns the client id the server assigns, and logout
 * unregisters and terminates. The server, connection and registration fields are set by login and
 * cleared together on logout or on a failed login. COM calls are timed through WebServiceProfiler,
 * and COM errors are rethrown as PPRIPDException.
 */
using System;

namespace com.quavanex.selveto.ipdifcomimpl
{
    using global::com.quavanex.selveto.ipdif;
  

#region JSharp Imports
using PPRIPDCOMException = com.quavanex.selveto.pprwebbrowser.exception.PPRIPDCOMException;
using PPRIPDException = com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException;
using PPRIPDLoginFailedException = com.quavanex.selveto.pprwebbrowser.exception.PPRIPDLoginFailedException;
using PPRIPDNoServerException = com.quavanex.selveto.pprwebbrowser.exception.PPRIPDNoServerException;
using WebServiceProfiler = com.quavanex.selveto.pprwebbrowser.util.WebServiceProfiler;
using com.ms.vjsharp.cor;

#endregion

/// <summary> Implementation of IPDLogin for COM jobs.
/// </summary>

[JavaFlags(32), JavaInterfaces("1;" +
"com/quavanex/selveto/ipdif/IPDLogin;")]
public partial class IPDLoginCOM:IPDBasicImplCOM, IPDLogin
{
	
	/// <summary>
	/// Set by login and cleared by logout or a failed login; login refuses to run while it is set.
	/// </summary>
	private IPDServerCOM _ipdServer;
	
	/// <summary>
	/// Machine name and process id of this process, captured in findServer and copied into the
	/// client info at registration.
	/// </summary>
	private EPPOOLINGSERVERLib.tagEPInfoProvidedClient _infoClient;
	
	private EPPOOLINGSERVERLib.IEPServerConnection _serverConnection;
	
	private EPPOOLINGSERVERLib.IEPClientRegistrationInfo _regInfo;
	
	public IPDLoginCOM(System.Int32 clientID):base(clientID)
	{
		_ipdServer = null;
		_serverConnection = null;
		_regInfo = null;
	}

	
	#region IPDLogin Members

    /// <summary>
    /// findServer runs outside the try, so its exceptions propagate without the cleanup below.
    /// </summary>
    public virtual int login(string iUser, string iPassword)
	{
        if (_ipdServer != null)
            throw new PPRIPDLoginFailedException("WebService is still logged in to IPD. Cannot login twice.");
        findServer();

        try
        {
		EPPOOLINGSERVERLib.tagEPClientInfo clientinfo = new EPPOOLINGSERVERLib.tagEPClientInfo();
        clientinfo.bstrComputerName = _infoClient.bstrMachine;
		clientinfo.bstrUserName = iUser;
		clientinfo.bstrPWD = iPassword;
		clientinfo.bSuperUserTask = 0;
		clientinfo.bstrTransactionName = "Default Transaction";
		// findServer stored the process id as a decimal string, and it is parsed back to the
		// unsigned type the COM struct needs.
		clientinfo.ulProcessID = uint.Parse(_infoClient.bstrProcessId);
		_regInfo = _ipdServer.register(clientinfo);
		return getClientId();
        }
        catch
        {
            try
            {
                terminate();
            }
            catch (PPRIPDException)
            {
            }
            finally
            {
                _serverConnection = null;
                _regInfo = null;
                _ipdServer = null;
            }
            throw;
        }
	}

    /// <summary>
    /// Unregisters the given id first and then terminates the connection; the fields are cleared
    /// only if both calls return normally.
    /// </summary>
    public virtual void logout(int iClientID)
	{
		_ipdServer.unregister(iClientID);
		terminate();
        _serverConnection = null;
        _regInfo = null;
        _ipdServer = null;
	}

    public virtual IPDServerCOM getServer()
	{
        return _ipdServer;
	}
	
	// Locates an existing IPD Server or creates a new one.
	private void  findServer()
	{
        
		EPPOOLINGSERVERLib.EPPoolingServerClass ipdpooling = null;
        
		// If the constructor throws, this finally throws PPRIPDNoServerException, which replaces
		// the original exception.
		try
		{
			ipdpooling = new EPPOOLINGSERVERLib.EPPoolingServerClass();
		}
		finally
		{
            if (ipdpooling == null)
                throw new PPRIPDNoServerException("Cannot start IPD Server: Creation of poolingserver failed.");
		}


		EPPOOLINGSERVERLib.tagEPInfoProvidedClient infoclient = new EPPOOLINGSERVERLib.tagEPInfoProvidedClient();
        infoclient.bstrMachine = System.Environment.MachineName;
        System.Diagnostics.Process thisProc = System.Diagnostics.Process.GetCurrentProcess();
        int intProcessID = thisProc.Id;
        infoclient.bstrProcessId = System.Convert.ToString(intProcessID);
        
		// A positive result selects the authenticated connection path; zero or a negative result
		// uses the plain one.
		int supported = ipdpooling.IsClientModuleAuthenticationEnabled();

        if (supported > 0)
			_serverConnection = GetSecureServerConn(ipdpooling, (EPPOOLINGSERVERLib.EPDCOMConnectionMode) 0, infoclient);
		else
            _serverConnection = getServerConn(ipdpooling, (EPPOOLINGSERVERLib.EPDCOMConnectionMode)0, infoclient);
        _infoClient = infoclient;
		_ipdServer = getIPDServer();
		ipdpooling = null;
	}


	// Terminates the server connection.
	private void  terminate()
	{
        long durationSpan = WebServiceProfiler.getInstance().beginIPDMeasurement(getClientID(), "IEPServerConnection.Terminate");
        bool succeeded = true;
        try
        {
            _serverConnection.Terminate();
        }
        catch (System.Runtime.InteropServices.COMException e)
        {
            succeeded = false;
            throw new PPRIPDException(e);
        }
        finally
        {
            WebServiceProfiler.getInstance().endIPDMeasurement(getClientID(), durationSpan, succeeded);
        }
    }
	
	/// <summary>
	/// Returns the id the server assigned at registration, which login hands back; the profiling
	/// calls use the separate getClientID.
	/// </summary>
	private int getClientId()
	{
        long durationSpan = WebServiceProfiler.getInstance().beginIPDMeasurement(getClientID(), "IEPClientRegistrationInfo.GetClientId");
        bool succeeded = true;
        try
        {
            return _regInfo.GetClientId();
        }
        catch (System.Runtime.InteropServices.COMException e)
        {
            succeeded = false;
            throw new PPRIPDException(e);
        }
        finally
        {
            WebServiceProfiler.getInstance().endIPDMeasurement(getClientID(), durationSpan, succeeded);
        }
    }
	#endregion
}



}
