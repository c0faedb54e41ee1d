using System;
using System.EnterpriseServices;
using System.EnterpriseServices.CompensatingResourceManager;
using java.lang;
namespace com.quavanex.catjsystem.catjsytransaction
{
	/// <java-interface/>
	public interface ICATTransactional
	{
		/// <java-throws><type name="java.lang.Exception"/></java-throws>
		void runTransactional(object iExtraInfo);
		}
	}
