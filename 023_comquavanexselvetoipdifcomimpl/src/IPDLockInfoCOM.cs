/*
 * Exposes one lock record from the IPD COM server through the IPDLockInfo interface, reading each
 * field from the stored EPLockInfo on every call. String fields come back as they are, and integer
 * fields are widened to long and boxed in java.lang.Long.
 */
using System;

namespace com.quavanex.selveto.ipdifcomimpl
{
    using global::com.quavanex.selveto.ipdif;
#region JSharp Imports
using com.ms.vjsharp.cor;

#endregion

/// <summary> Implementation of IPDLockInfo for COM jobs.
/// 
/// </summary>
[JavaFlags(32), JavaInterfaces("1;" +
"com/quavanex/selveto/ipdif/IPDLockInfo;")]
public class IPDLockInfoCOM:IPDBasicImplCOM, IPDLockInfo
{
	private IPDSERVERLib.EPLockInfo _lockInfo;
	
	public IPDLockInfoCOM(System.Int32 clientID, IPDSERVERLib.EPLockInfo lockInfo):base(clientID)
	{
		_lockInfo = lockInfo;
	}
	#region IPDLockInfo Members

	public virtual string getComputerName()
	{
		return _lockInfo.bstrComputerName;
	}

	public virtual string getLockDate()
	{
		return _lockInfo.bstrLockDate;
	}

	public virtual string getObjectId()
	{
		return _lockInfo.bstrObjectId;
	}

	public virtual string getUserName()
	{
		return _lockInfo.bstrUserName;
	}

	/// <summary>
	/// The COM integer is widened to long before boxing; the other Long getters below do the same
	/// with their own fields.
	/// </summary>
	public virtual java.lang.Long getClientId()
	{
		 return new java.lang.Long((long)_lockInfo.lClientId);
	}

	public virtual java.lang.Long getLockMode()
	{
		 return new java.lang.Long((long)_lockInfo.lLockMode);
	}

	public virtual java.lang.Long getNumberOfLocks()
	{
		 return new java.lang.Long((long)_lockInfo.lNumOfLocks);
	}

	public virtual java.lang.Long getProcessId()
	{
        return new java.lang.Long((long)_lockInfo.lProcessID);
	}

	#endregion
	
}
}
