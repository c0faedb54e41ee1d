/*
 * Holds one method's call count and summed inclusive and exclusive times within a class's
 * statistics. toXML and fromXML write and read them as a Method element whose attributes mirror
 * the fields.
 */
using System;
using com.quavanex.catjsystem.catjsyxmlapp;
using com.ms.vjsharp.cor;
using com.ms.vjsharp.lang;
namespace com.quavanex.catjsystem.catjsyprofiler
{
	public class CATMethodStat
	{
		private System.Int32 _callsCount;
		private System.Int64 _inclTime;
		private System.Int64 _exclTime;
		private System.String _name;
		public CATMethodStat(System.String iName)
		{
			_callsCount = 0;
			_inclTime = 0;
			_exclTime = 0;
			_name = iName;
		}
		// Instance Methods
		public virtual System.String getMethodName()
		{
			return _name;
		}
		/// <summary>
		/// Times are summed, so averages are the totals divided by the calls count. For example, 4
		/// ms and 6 ms inclusive give 10 ms over 2 calls, an average of 5 ms.
		/// </summary>
		public virtual void called(System.Int64 iInclTime, System.Int64 iExclTime)
		{
			_callsCount = _callsCount + 1;
			_inclTime = _inclTime + iInclTime;
			_exclTime = _exclTime + iExclTime;
		}
		public virtual System.Int32 getCallsCount()
		{
			return _callsCount;
		}
		public virtual System.Int64 getInclusiveTime()
		{
			return _inclTime;
		}
		public virtual System.Int64 getExclusiveTime()
		{
			return _exclTime;
		}
		public virtual CATXMLNode toXML()
		{
			CATXMLNode node = new CATXMLNode("Method");
			node.setAttr("Name", new java.lang.StringBuffer().append("").append(_name).ToString());
			node.setAttr("CallsCount", new java.lang.StringBuffer().append("").append(_callsCount).ToString());
			node.setAttr("InclTime", new java.lang.StringBuffer().append("").append(_inclTime).ToString());
			node.setAttr("ExclTime", new java.lang.StringBuffer().append("").append(_exclTime).ToString());
			return node;
		}
		public static CATMethodStat fromXML(CATXMLNode iNode)
		{
			// Attributes absent from the element read as 0, and an absent Name leaves the method
			// name null.
			CATMethodStat newStat = new CATMethodStat(iNode.getAttr("Name", null));
			newStat._callsCount = java.lang.Integer.parseInt(iNode.getAttr("CallsCount", "0"));
			newStat._inclTime = java.lang.Long.parseLong(iNode.getAttr("InclTime", "0"));
			newStat._exclTime = java.lang.Long.parseLong(iNode.getAttr("ExclTime", "0"));
			return newStat;
		}
	}
}
