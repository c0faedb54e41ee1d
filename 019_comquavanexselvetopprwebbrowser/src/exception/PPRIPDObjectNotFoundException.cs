/*
 * Object-not-found exception using code 1318, the same code as the attribute-not-found exception.
 * An id yields "Object not found: " followed by the id, and the COM form keeps the COM code and
 * message.
 */
using System;
namespace com.quavanex.selveto.pprwebbrowser.exception
{
	
	public class PPRIPDObjectNotFoundException : PPRIPDException
	{
		public PPRIPDObjectNotFoundException():base(1318, "PPRIPDObjectNotFoundException")
		{
		}
		public PPRIPDObjectNotFoundException(System.String id):base(1318, new System.Text.StringBuilder().Append("Object not found: ").Append(id).ToString())
		{
		}
		
		public PPRIPDObjectNotFoundException(System.Runtime.InteropServices.COMException coe):base(coe)
		{
		}
	} //end of class
} //end of namespace
