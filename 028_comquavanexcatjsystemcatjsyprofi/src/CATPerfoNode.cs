/*
 * A node of a timing tree. It knows its father and an ordered list of children, measures
 * wall-clock milliseconds between start and stop, and serializes itself and its whole subtree to
 * XML.
 */
using System;
using com.quavanex.catjsystem.catjsyxmlapp;
using com.ms.vjsharp.cor;
using com.ms.vjsharp.lang;
namespace com.quavanex.catjsystem.catjsyprofiler
{
	public class CATPerfoNode
	{
		private System.String _name;
		private System.Int64 _startTime;
		private System.Int64 _inclTime;
		private System.Int64 _exclTime;
		private java.util.Vector _children;
		/// <summary>
		/// Set once at construction and never changed by addChild or removeChild, so the caller
		/// must keep a node's father and the list it sits in consistent.
		/// </summary>
		private CATPerfoNode _father;
		public CATPerfoNode(CATPerfoNode iFather, System.String iName)
		{
			_children = new java.util.Vector();
			_father = iFather;
			_name = iName;
		}
		// Instance Methods
		public virtual void addChild(CATPerfoNode iChild)
		{
			_children.addElement(iChild);
		}
		public virtual void removeChild(CATPerfoNode iChild)
		{
			_children.removeElement(iChild);
		}
		public virtual java.util.Enumeration getChildren()
		{
			return _children.elements();
		}
		public virtual CATPerfoNode getFather()
		{
			return _father;
		}
		public virtual void start()
		{
			_startTime = java.lang.System.currentTimeMillis();
		}
		public virtual void stop()
		{
			System.Int64 stopTime = java.lang.System.currentTimeMillis();
			_inclTime = stopTime - _startTime;
			_exclTime = _inclTime;
			// Exclusive time is inclusive time minus the children's inclusive times as they stand
			// when this node stops. For example, a 10 ms node with children of 3 ms and 4 ms keeps
			// 3 ms. Children must be stopped first, or their times read as 0 or stale.
			for (System.Int32 i = 0; i < _children.size(); i++)
			{
				CATPerfoNode child = (CATPerfoNode) _children.elementAt(i);
				_exclTime = _exclTime - child.getInclusiveTime();
			}
		}
		public virtual System.Int64 getInclusiveTime()
		{
			return _inclTime;
		}
		public virtual System.Int64 getExclusiveTime()
		{
			return _exclTime;
		}
		public virtual System.String getName()
		{
			return _name;
		}
		public virtual CATXMLNode toXML()
		{
			CATXMLNode node = new CATXMLNode("CATPerfoNode");
			node.setAttr("Name", new java.lang.StringBuffer().append("").append(_name).ToString());
			node.setAttr("InclTime", new java.lang.StringBuffer().append("").append(_inclTime).ToString());
			node.setAttr("ExclTime", new java.lang.StringBuffer().append("").append(_exclTime).ToString());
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
