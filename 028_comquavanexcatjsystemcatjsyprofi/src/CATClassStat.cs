/*
 * Accumulates per-class figures: the call count, summed inclusive and exclusive times, a
 * per-method breakdown in CATMethodStat entries, and counts of objects created and destroyed. The
 * tracker feeds it through methodCalled, objCreated and objDestroyed. toXML and fromXML write and
 * rebuild all of it, with the method entries as child nodes.
 */
using System;
using System.Collections;
using com.quavanex.catjsystem.catjsyxmlapp;
using com.ms.vjsharp.cor;
using com.ms.vjsharp.lang;
namespace com.quavanex.catjsystem.catjsyprofiler
{
	public class CATClassStat
	{
		private System.Int32 _callsCount;
		private System.Int64 _inclTime;
		private System.Int64 _exclTime;
		/// <summary>
		/// Maps a method name to its CATMethodStat. It is created on the first methodCalled and
		/// stays null for a class that only had objects counted.
		/// </summary>
		private java.util.Hashtable _methods;
		private System.Int32 _countCreated;
		private System.Int32 _countDestroyed;
		private System.String _className;
		public CATClassStat(System.String iClassName)
		{
			_callsCount = 0;
			_inclTime = 0;
			_exclTime = 0;
			_className = iClassName;
		}
		// Instance Methods
		public virtual System.String getClassName()
		{
			return _className;
		}
		public virtual java.util.Enumeration getMethodsStats()
		{
			if (_methods == null)
				return null;
			else
				return _methods.elements();
		}
		/// <summary>
		/// Adds one call to the class totals and to the matching method entry, creating that entry
		/// on first use. For example, calls of 5 ms inclusive and 3 ms exclusive to methods a and b
		/// give class totals of 2 calls, 10 ms and 6 ms, with one call per method.
		/// </summary>
		public virtual void methodCalled(System.String iMethodName, System.Int64 iInclTime, System.Int64 iExclTime)
		{
			_callsCount = _callsCount + 1;
			_inclTime = _inclTime + iInclTime;
			_exclTime = _exclTime + iExclTime;
			if (_methods == null)
				_methods = new java.util.Hashtable();
			CATMethodStat methodStat = (CATMethodStat) _methods.get(iMethodName);
			if (methodStat == null)
			{
				methodStat = new CATMethodStat(iMethodName);
				methodStat.called(iInclTime, iExclTime);
				_methods.put(iMethodName, methodStat);
			}
			else
				methodStat.called(iInclTime, iExclTime);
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
		/// <summary>
		/// Counts the objects still alive as created minus destroyed, which goes negative when more
		/// destructions than creations were seen.
		/// </summary>
		public virtual System.Int32 getCount()
		{
			return _countCreated - _countDestroyed;
		}
		public virtual System.Int32 getCountCreated()
		{
			return _countCreated;
		}
		public virtual System.Int32 getCountDestroyed()
		{
			return _countDestroyed;
		}
		public virtual void objCreated()
		{
			_countCreated = _countCreated + 1;
		}
		public virtual void objDestroyed()
		{
			_countDestroyed = _countDestroyed + 1;
		}
		public virtual CATXMLNode toXML()
		{
			CATXMLNode node = new CATXMLNode("Class");
			node.setAttr("Name", new java.lang.StringBuffer().append("").append(_className).ToString());
			node.setAttr("CallsCount", new java.lang.StringBuffer().append("").append(_callsCount).ToString());
			node.setAttr("InclTime", new java.lang.StringBuffer().append("").append(_inclTime).ToString());
			node.setAttr("ExclTime", new java.lang.StringBuffer().append("").append(_exclTime).ToString());
			node.setAttr("Created", new java.lang.StringBuffer().append("").append(_countCreated).ToString());
			node.setAttr("Destroyed", new java.lang.StringBuffer().append("").append(_countDestroyed).ToString());
			java.util.Enumeration methodEnum = getMethodsStats();
			if (methodEnum != null)
			{
				for (; methodEnum.hasMoreElements(); )
				{
					CATMethodStat method = (CATMethodStat) methodEnum.nextElement();
					node.addNode(method.toXML());
				}
			}
			return node;
		}
		public static CATClassStat fromXML(CATXMLNode iNode)
		{
			// Missing numeric attributes default to 0, and a missing Name gives a null class name.
			// Every child element is read as a method entry. A non-numeric value makes parseInt or
			// parseLong throw.
			CATClassStat newStat = new CATClassStat(iNode.getAttr("Name", null));
			newStat._callsCount = java.lang.Integer.parseInt(iNode.getAttr("CallsCount", "0"));
			newStat._countCreated = java.lang.Integer.parseInt(iNode.getAttr("Created", "0"));
			newStat._countDestroyed = java.lang.Integer.parseInt(iNode.getAttr("Destroyed", "0"));
			newStat._inclTime = java.lang.Long.parseLong(iNode.getAttr("InclTime", "0"));
			newStat._exclTime = java.lang.Long.parseLong(iNode.getAttr("ExclTime", "0"));
			newStat._methods = new java.util.Hashtable();
			java.util.Enumeration children = iNode.getChildren();
			for (; children.hasMoreElements(); )
			{
				CATXMLNode child = (CATXMLNode) children.nextElement();
				CATMethodStat method = CATMethodStat.fromXML(child);
				newStat._methods.put(method.getMethodName(), method);
			}
			return newStat;
		}
	}
}
