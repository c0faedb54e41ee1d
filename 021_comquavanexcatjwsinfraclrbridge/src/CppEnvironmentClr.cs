/*
 * Fills the shared Environment from the native side. setup reads one string from an export of
 * CATJWSApiCppCom.dll, turns it into a map with Environment.convertToMap and passes that map to
 * Environment.setup.
 */
using System;
using System.Runtime.InteropServices;
using com.quavanex.catjwsinfra.catjwsicppdispatcher;
using Environment = com.quavanex.catjwsinfra.catjwsicppdispatcher.Environment;

namespace com.quavanex.catjwsinfra.clrbridge
{
	public class CppEnvironmentClr : CppEnvironment
	{
		public CppEnvironmentClr()
		{
		}
		
	    [DllImport("CATJWSApiCppCom.dll", CharSet=CharSet.Unicode, EntryPoint="getNativeEnvironment")]
        	public static extern String getNativeEnvironment();
			
		public override void setup()
		{
			Environment.setup( Environment.convertToMap(  getNativeEnvironment() ) );
		}
	}
}
