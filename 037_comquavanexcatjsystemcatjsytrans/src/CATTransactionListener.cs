/*
 * Callback contract for code told of a transaction's end, with afterCompletion receiving a
 * CATTransactionStatus value.
 */
using System.EnterpriseServices;
using System.EnterpriseServices.CompensatingResourceManager;
using java.lang;
namespace com.quavanex.catjsystem.catjsytransaction
{
	/// <java-interface/>
	public interface CATTransactionListener
	{
		void beforeCompletion();
		void afterCompletion(int iTxStatus);
		}
	}
