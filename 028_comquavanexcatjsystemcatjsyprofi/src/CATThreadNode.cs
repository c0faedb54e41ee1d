/*
 * Tracks one thread's position in the call tree. The current node starts at the thread node
 * itself, and enterBranch descends into a new child. exitBranch or destroyBranch climbs back, and
 * destroyBranch also drops the child.
 */
using System;
using com.quavanex.catjsystem.catjsyxmlapp;
using com.ms.vjsharp.cor;
using com.ms.vjsharp.lang;
namespace com.quavanex.catjsystem.catjsyprofiler
{
	public class CATThreadNode : CATPerfoNode
	{
		private CATPerfoNode _curNode;
		public CATThreadNode(CATPerfoNode iFather, System.String iName) : base(iFather, iName)
		{
			_curNode = this;
		}
		// Instance Methods
		public virtual CATPerfoNode getCurNode()
		{
			return _curNode;
		}
		public virtual void enterBranch(CATPerfoNode iNode)
		{
			_curNode.addChild(iNode);
			_curNode = iNode;
		}
		public virtual void exitBranch()
		{
			_curNode = _curNode.getFather();
		}
		public virtual void destroyBranch()
		{
			CATPerfoNode oldNode = _curNode;
			_curNode = _curNode.getFather();
			_curNode.removeChild(oldNode);
		}
	}
}
