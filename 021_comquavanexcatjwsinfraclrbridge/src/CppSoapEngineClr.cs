/*
 * COM-visible entry that passes each message straight to the static CppSoapEngine.pushMessage.
 * Instances hold no state.
 */
using System;
using com.quavanex.catjwsinfra.catjwsicppdispatcher;

namespace com.quavanex.catjwsinfra.clrbridge
{
	public class CppSoapEngineClr : ICppSoapEngineClr
	{
		public CppSoapEngineClr()
		{
		}
		
		
        public void pushMessage(String message)
        {
            com.quavanex.catjwsinfra.catjwsicppdispatcher.CppSoapEngine.pushMessage(message);
        }
	}
}
