/*
 * Exception for a missing attribute, using code 1318. Given a name, its message is "Attribute not
 * found: " followed by that name. The COM form keeps the COM error's code and message instead.
 */
using System;
namespace com.quavanex.selveto.pprwebbrowser.exception
{
	
	public class PPRIPDAttributeNotFoundException : PPRIPDException
	{
		public PPRIPDAttributeNotFoundException():base(1318, "PPRIPDAttributeNotFoundException")
		{
		}
		public PPRIPDAttributeNotFoundException(System.String name):base(1318, new System.Text.StringBuilder().Append("Attribute not found: ").Append(name).ToString())
		{
		}
		
		public PPRIPDAttributeNotFoundException(System.Runtime.InteropServices.COMException coe):base(coe)
		{
		}
	} //end of class
} //end of namespace
