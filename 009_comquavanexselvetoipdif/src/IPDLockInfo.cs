/*
 * Read-only accessors for a lock record: object, user, computer, date, client, process, mode and
 * count.
 */
using System;
namespace com.quavanex.selveto.ipdif
{

	public interface IPDLockInfo
	{
		String getComputerName();
		String getLockDate();
		String getObjectId();		
		String getUserName();
		java.lang.Long getClientId();
		java.lang.Long getLockMode();
		java.lang.Long getNumberOfLocks();
		java.lang.Long getProcessId();
	}
}
