/*
 * Wraps a single clause string passed to the attribute-definition calls of the service base; it is
 * stored and returned as given, with no parsing or validation here.
 */
using System;
using com.quavanex.pprgenericws;
namespace com.quavanex.pprgenericws
{
	
	[System.Runtime.InteropServices.Guid("cba9ff32-9b16-4209-b0e0-14100dd68793")]
	public class ModeClause
	{
		private string _Clause;
		
		public ModeClause()
		{
		}
		
		public ModeClause(string iClause)
		{
			_Clause = iClause;
		} //ModeClause(String)
		
		public virtual string getClause()
		{
			return _Clause;
		} //getClause()
		
		public virtual void  setClause(string iValue)
		{
			_Clause = iValue;
		} //setClause(String)
	} //public class ModeClause
}
