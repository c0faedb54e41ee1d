/*
 * Wraps a server COM object so that callers get per-client profiling and exception translation on
 * each call. Every wrapper method opens a WebServiceProfiler measurement under the current client
 * ID and calls the COM interface. If a COMException is caught, it marks the measurement
 * unsuccessful and rethrows it as a PPRIPDException. The measurement is closed in a finally block.
 * register adopts the client ID the server returns, and updateObjectLocks drives the same object's
 * lock manager interface through lock, state and unlock calls for a batch of objects.
 */
using System;
using com.quavanex.selveto.pprwebbrowser.util;
using com.quavanex.selveto.pprwebbrowser.exception;
using EPPOOLINGSERVERLib;
using IPDSERVERLib;
using System.Runtime.InteropServices;
namespace com.quavanex.selveto.ipdifcomimpl
{
	public class IPDServerCOM: IPDBasicImplCOM
	{
        /// <summary>
        /// The COM server every call goes through; getServerLockMng also reaches the lock manager
        /// by casting this same object.
        /// </summary>
        private IEPIPDServer _server = null;
        /// <summary>
        /// Object type passed to every lock, unlock and state query made here, so all these locks
        /// live under this one type.
        /// </summary>
        private const String LOCKTYPE = "Data";

        public IPDServerCOM(int clientID, IEPIPDServer server)
            : base(clientID)
		{
            _server = server;
		}

        /// <summary>
        /// Returns the raw COM object, so calls made on it skip the profiling and the
        /// PPRIPDException translation done in this class.
        /// </summary>
        public virtual IEPIPDServer getImpl()
		{
		    return _server;
		}

        /// <summary>
        /// clsid is a Guid value passed to the server by ref, so any value the server writes back
        /// stays local to this method and never reaches the caller.
        /// </summary>
        public virtual Object getComObject(int clientid, System.Guid clsid, uint count, tagComObjectParam comobjparam)
		{
            long begin = WebServiceProfiler.getInstance().beginIPDMeasurement(this.getClientID(), "IEPIPDServer.GetComObjectSlow");
            Boolean successfull = true;
            try
            {
                return _server.GetComObjectSlow(clientid, ref clsid, count, ref comobjparam);
            }
            catch (COMException ex)
            {
                // Clearing the flag before rethrowing makes the finally block record the
                // measurement as failed.
                successfull = false;
                throw new PPRIPDException(ex);
            }
            finally
            {
                WebServiceProfiler.getInstance().endIPDMeasurement(this.getClientID(), begin, successfull);
            }
		}

        public virtual void unregister(int clientid)
		{
            long begin = WebServiceProfiler.getInstance().beginIPDMeasurement(this.getClientID(), "IEPIPDServer.Unregister");
            Boolean successfull = true;
            try
            {
                _server.Unregister(clientid);
            }
            catch (COMException ex)
            {
                successfull = false;
                throw new PPRIPDException(ex);
            }
            finally
            {
                WebServiceProfiler.getInstance().endIPDMeasurement(this.getClientID(), begin, successfull);
            }
		}

        /// <summary>
        /// Adopts the client ID from the returned info for this wrapper; the measurement begins
        /// under the old ID and, on success, ends under the new one because setClientID runs before
        /// the finally block.
        /// </summary>
        public virtual IEPClientRegistrationInfo register(tagEPClientInfo clientinfo)
		{
            long begin = WebServiceProfiler.getInstance().beginIPDMeasurement(this.getClientID(), "IEPIPDServer.Register");
            Boolean successfull = true;
            try
            {
                IEPClientRegistrationInfo info = _server.Register(clientinfo);
                setClientID(info.GetClientId());
                return info;
            }
            catch (COMException ex)
            {
                successfull = false;
                // Unlike the other wrappers, the COMException itself is not wrapped; only its
                // message survives, appended to a login failure text under code 1308.
                throw new PPRIPDException(1308, "Login failed. Original message:\n" + ex.Message);
            }
            finally
            {
                WebServiceProfiler.getInstance().endIPDMeasurement(this.getClientID(), begin, successfull);
            }
		}

        public virtual System.Guid getServerClassId(String progid)
		{
            long begin = WebServiceProfiler.getInstance().beginIPDMeasurement(this.getClientID(), "IEPIPDServer.GetServerClassId");
            Boolean successfull = true;
            try
            {
                return _server.GetServerClassId(progid);
            }
            catch (COMException ex)
            {
                successfull = false;
                throw new PPRIPDException(ex);
            }
            finally
            {
                WebServiceProfiler.getInstance().endIPDMeasurement(this.getClientID(), begin, successfull);
            }
		}

        /// <summary>
        /// For each IPDLockData, applies the add mode first, then releases the delete mode, reading
        /// the lock state after each change. Every entry gets an IPDLockInfoCOM appended to the
        /// caller-supplied oNewLockState, and entries whose change did not fully take effect are
        /// also returned. An empty iLockData returns an empty vector without touching the lock
        /// manager.
        /// </summary>
        public virtual java.util.Vector updateObjectLocks(int clientId, java.util.Vector iLockData, java.util.Vector oNewLockState)
		{
            java.util.Vector failedLocks = new java.util.Vector();
            if (!iLockData.isEmpty())
            {
                IEPIPDServerLockMng serverLockMng = getServerLockMng();
                
                java.util.Enumeration lockDataEnum = iLockData.elements();
                while (lockDataEnum.hasMoreElements())
                {
                    com.quavanex.selveto.ipdif.IPDLockData lockData = (com.quavanex.selveto.ipdif.IPDLockData)lockDataEnum.nextElement();
                    // These defaults survive only when no lock is added; otherwise lockObject
                    // replaces the whole structure with the server's answer.
                    EPLockInfo lockInfo = new EPLockInfo();
                    lockInfo.lClientId = clientId;
                    lockInfo.lLockMode = lockInfo.lNumOfLocks = lockInfo.lProcessID = 0;
                    lockInfo.bstrObjectId = lockData.getObjectId();
                    lockInfo.bstrComputerName = lockInfo.bstrLockDate = lockInfo.bstrUserName = "";
                    int lockModeNew = lockData.getAddLockMode();
                    int lockModeDelete = lockData.getDelLockMode();
                    int state = 0;
				
                    Boolean lockSuccessful = true;
                    if (lockModeNew > 0)
                    {
                        lockInfo = lockObject(serverLockMng, clientId, lockData.getObjectId(), LOCKTYPE, lockModeNew);
                        state = getLockState(serverLockMng, clientId, lockData.getObjectId(), LOCKTYPE);
                        // Success needs every requested bit present: add mode 3 with state 1 gives
                        // 1 & 3 = 1, not 3, so the entry counts as failed.
                        int stateToLock = state & lockModeNew;
                        if (stateToLock != lockModeNew)
                            lockSuccessful = false;
                    }
                    else
                        state = getLockState(serverLockMng, clientId, lockData.getObjectId(), LOCKTYPE);

                    // Only bits currently held are released: delete mode 6 with state 5 becomes 4,
                    // and delete mode 2 with state 1 becomes 0, so no unlock call is made.
                    lockModeDelete &= state;
                    if (lockModeDelete > 0)
                    {
                        unlockObject(serverLockMng, clientId, lockData.getObjectId(), LOCKTYPE, -1, lockModeDelete);
                        state = getLockState(serverLockMng, clientId, lockData.getObjectId(), LOCKTYPE);
                        // Any released bit still set afterwards marks failure; with delete mode 4
                        // and a new state of 1, 1 & 4 = 0 and the entry stays successful.
                        int stateToUnlock = state & lockModeDelete;
                        if (!stateToUnlock.Equals(0))
                            lockSuccessful = false;
                    }
                    // The reported mode is the last state read, not the requested mode.
                    lockInfo.lLockMode = state;
				
                    // The wrapper carries this instance's client ID, while the lock info carries
                    // the clientId argument.
                    com.quavanex.selveto.ipdif.IPDLockInfo newInfo = new IPDLockInfoCOM(this.getClientID(), lockInfo);
                    oNewLockState.addElement(newInfo);
                    if (!(lockSuccessful))
                        failedLocks.addElement(newInfo);
                }
            }
            return failedLocks;
		}

        private IEPIPDServerLockMng getServerLockMng()
		{
		    long begin = WebServiceProfiler.getInstance().beginIPDMeasurement(this.getClientID(), "IPDServer.getServerLockMng");
            Boolean successfull = true;
            try
            {
                // A cast on a COM object is answered by querying it for the lock manager
                // interface.
                return (IEPIPDServerLockMng)_server;
            }
            catch (COMException ex)
            {
                successfull = false;
                throw new PPRIPDException(ex);
            }
            finally
            {
                WebServiceProfiler.getInstance().endIPDMeasurement(this.getClientID(), begin, successfull);
            }
		}

        private EPLockInfo lockObject(IEPIPDServerLockMng theObject, int clientId, String objectId, String objectType, int lockMode)
		{
		    long begin = WebServiceProfiler.getInstance().beginIPDMeasurement(this.getClientID(), "IEPIPDServerLockMng.LockObject");
            Boolean successfull = true;
		    try
		    {
		        return theObject.LockObject(clientId, objectId, objectType, lockMode);
		    }
		    catch (COMException ex)
		    {
                successfull = false;
		        throw new PPRIPDException(ex);
		    }
		    finally
		    {
                WebServiceProfiler.getInstance().endIPDMeasurement(this.getClientID(), begin, successfull);
		    }
		}

        /// <summary>
        /// unlockNow is passed through unchanged; updateObjectLocks always supplies -1.
        /// </summary>
        private void unlockObject(IEPIPDServerLockMng theObject, int clientId, String objectId, String objectType, int unlockNow, int lockMode)
		{
		    long begin = WebServiceProfiler.getInstance().beginIPDMeasurement(this.getClientID(), "IEPIPDServerLockMng.UnlockObject");
            Boolean successfull = true;
		    try
		    {
		        theObject.UnlockObject(clientId, objectId, objectType, unlockNow, lockMode);
		    }
		    catch (COMException ex)
		    {
                successfull = false;
		        throw new PPRIPDException(ex);
		    }
		    finally
		    {
                WebServiceProfiler.getInstance().endIPDMeasurement(this.getClientID(), begin, successfull);
		    }
		}

        /// <summary>
        /// The COM call takes object ID and type before the client ID, unlike LockObject and
        /// UnlockObject, which take the client ID first.
        /// </summary>
        private int getLockState(IEPIPDServerLockMng theObject, int clientId, String objectId, String objectType)
		{
		    long begin = WebServiceProfiler.getInstance().beginIPDMeasurement(this.getClientID(), "IEPIPDServerLockMng.GetLockState");
            Boolean successfull = true;
		    try
		    {
		        return theObject.GetLockState(objectId, objectType, clientId);
		    }
		    catch (COMException ex)
		    {
                successfull = false;
		        throw new PPRIPDException(ex);
		    }
		    finally
		    {
                WebServiceProfiler.getInstance().endIPDMeasurement(this.getClientID(), begin, successfull);
		    }
		}
	}
}
