/*
 * Records one profiled method call as a node in the timing tree. The base node holds the target
 * class name and the times. This subclass adds the calling class, the calling method, the called
 * method and any throwable the call ended with. toXML writes these as attributes and then recurses
 * into every child, so serializing one call node emits its whole subtree of nested calls.
 */
using System;
using com.quavanex.catjsystem.catjsyxmlapp;
using com.ms.vjsharp.cor;
namespace com.quavanex.catjsystem.catjsyprofiler
{
	public class CATCallNode : CATPerfoNode
	{
		private System.String _methodName;
		private System.String _caller;
		private System.String _callerMethod;
		// exception thrown in this node
		private java.lang.Throwable _throw;
		// Class constructors
		public CATCallNode(CATPerfoNode iFather, System.String iCaller, System.String iCallerMethod, System.String iClassName, System.String iMethodName) : base(iFather, iClassName)
		{
			_caller = iCaller;
			_callerMethod = iCallerMethod;
			_methodName = iMethodName;
		}
		public virtual void setException(java.lang.Throwable iThrow)
		{
			_throw = iThrow;
		}
		public virtual java.lang.Throwable getException()
		{
			return _throw;
		}
		// Instance Methods
		public virtual System.String getCaller()
		{
			return _caller;
		}
		public virtual System.String getShortCaller()
		{
			// "a.b.C" gives "C"; a name with no dot has lastIndexOf -1 and is returned whole.
			return com.ms.vjsharp.lang.StringImpl.substring(_caller, com.ms.vjsharp.lang.StringImpl.lastIndexOf(_caller, '.') + 1);
		}
		public virtual System.String getCallerMethod()
		{
			return _callerMethod;
		}
		/// <summary>
		/// Applies the same trimming as getShortCaller to the target class name held by the base
		/// node, so "a.b.C" gives "C".
		/// </summary>
		public virtual System.String getShortClassName()
		{
			return com.ms.vjsharp.lang.StringImpl.substring(getName(), com.ms.vjsharp.lang.StringImpl.lastIndexOf(getName(), '.') + 1);
		}
		public virtual System.String getClassName()
		{
			return getName();
		}
		public virtual System.String getMethodName()
		{
			return _methodName;
		}
		public override CATXMLNode toXML()
		{
			CATXMLNode node = new CATXMLNode("CATCallNode");
			// Appending to an empty buffer turns a null method name into the text "null". Caller
			// and CallerMethod below are passed to setAttr as they are.
			node.setAttr("MethodName", new java.lang.StringBuffer().append("").append(_methodName).ToString());
			node.setAttr("ClassName", getClassName());
			node.setAttr("Caller", _caller);
			node.setAttr("CallerMethod", _callerMethod);
			node.setAttr("InclTime", new java.lang.StringBuffer().append("").append(getInclusiveTime()).ToString());
			node.setAttr("ExclTime", new java.lang.StringBuffer().append("").append(getExclusiveTime()).ToString());
			// Children come out in the order they were added, which is the order the calls were
			// entered on that thread.
			java.util.Enumeration children = getChildren();
			for (; children.hasMoreElements(); )
			{
				CATPerfoNode child = (CATPerfoNode) children.nextElement();
				node.addNode(child.toXML());
			}
			return node;
		}
	}
}
