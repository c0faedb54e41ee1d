/*
 * Profiles method calls and object lifetimes under a mode built from the three bit flags.
 * trackCall invokes a method by reflection and, while tracking is active, brackets the call with
 * enterCall and exitCall. These push and pop a call node on the current thread's branch of a
 * shared tree and fold the stopped node's times into per-class statistics. trackObject hands out
 * an ObjectSticker whose creation and finalization update the object counts. save writes the tree
 * and the statistics as XML, and load reads back only the statistics.
 */
using System;
using System.Collections;
using System.IO;
using com.quavanex.catjsystem.catjsyxmlapp;
using com.ms.vjsharp.cor;
using com.ms.vjsharp.lang;
using com.ms.vjsharp.util;
namespace com.quavanex.catjsystem.catjsyprofiler
{
	public class CATCallTracker
	{
		// Class constants
		public const System.Int32 STATS_TRACKING = 1;
		public const System.Int32 OBJECTS_TRACKING = 2;
		public const System.Int32 CALLS_TRACKING = 4;
		private System.Int32 _mode;
		private CATSession _session;
		private System.Boolean _active;
		/// <summary>
		/// Holds the tracker made without a session; while it is set, getTracker returns it
		/// whatever session is passed.
		/// </summary>
		private static CATCallTracker _globalTracker;
		/// <summary>
		/// Maps a class name to its CATClassStat. It is created only when stats or objects are
		/// tracked, and is null otherwise.
		/// </summary>
		private java.util.Hashtable _classesTable;
		private CATPerfoNode _callsNode;
		private java.util.Hashtable _threadToNode;
		public static CATCallTracker getTracker(CATSession iSession)
		{
			if (_globalTracker != null)
				return _globalTracker;
			if (iSession == null)
				return null;
			return (CATCallTracker) iSession.getProperty("CATJDialog.CATCallTracker");
		}
		/// <summary>
		/// Creating a tracker always clears the static slot first, so a session's tracker is not
		/// shadowed by an earlier session-less one. With a null session, the new tracker fills that
		/// slot instead.
		/// </summary>
		public static CATCallTracker newTracker(CATSession iSession, System.Int32 iMode)
		{
			_globalTracker = null;
			CATCallTracker result = new CATCallTracker(iSession, iMode);
			if (iSession == null)
				_globalTracker = result;
			else
				iSession.setProperty("CATJDialog.CATCallTracker", result);
			return result;
		}
		private CATCallTracker(CATSession iSession, System.Int32 iMode)
		{
			_active = false;
			_session = iSession;
			_mode = iMode;
			// The call tree is built for stats alone too; stats need the per-call times it produces.
			if ((_mode & (CALLS_TRACKING | STATS_TRACKING)) != 0)
			{
				_callsNode = new CATPerfoNode(null, "Root");
				_threadToNode = new java.util.Hashtable();
			}
			if ((_mode & (STATS_TRACKING | OBJECTS_TRACKING)) != 0)
				_classesTable = new java.util.Hashtable();
		}
		// Instance Methods
		public virtual void start()
		{
			_active = true;
		}
		public virtual void stop()
		{
			_active = false;
		}
		public virtual System.Boolean isActive()
		{
			return _active;
		}
		public virtual System.Boolean isTracking(System.Int32 iTrack)
		{
			// True only if the tracker was started and any of the given bits is in the mode. For
			// example, mode 5 (stats and calls) with iTrack 2 gives false.
			return (_active && (_mode & iTrack) != 0);
		}
		public virtual System.Int32 getMode()
		{
			return _mode;
		}
		public virtual CATSession getSession()
		{
			return _session;
		}
		public virtual System.Boolean isTrackingCalls()
		{
			return isTracking(CALLS_TRACKING | STATS_TRACKING);
		}
		/// <summary>
		/// Looks up the public method matching iMethodName and iTypes on the target's runtime class
		/// and invokes it with iArgs. When the session's tracker is active for calls or stats, any
		/// throw is wrapped, handed to exitCall and rethrown, so the branch is popped whether the
		/// call returns or throws.
		/// </summary>
		[JavaThrownExceptions("1;java/lang/Throwable;")]
		public static System.Object trackCall(CATSession iSession, System.Object iCaller, System.String iCallerMethod, System.Object iTarget, System.String iMethodName, java.lang.Class[] iTypes, System.Object[] iArgs)
		{
			// Local variables
			java.lang.reflect.Method method = com.ms.vjsharp.lang.ObjectImpl.getClass(iTarget).getMethod(iMethodName, iTypes);
			CATCallTracker tracker = getTracker(iSession);
			if (tracker != null && tracker.isTrackingCalls())
			{
				tracker.enterCall(iCaller, iCallerMethod, iTarget, iMethodName);
				try
				{
					System.Object retVal = method.invoke(iTarget, iArgs);
					tracker.exitCall();
					return retVal;
				}
				catch (System.Exception _t)
				{
					java.lang.Throwable t = ThrowableWrapper.wrapThrowable(_t);
					tracker.exitCall(t);
					com.ms.vjsharp.util.Utilities.cacheStackTrace(t);
					throw t;
				}
			}
			else
				return method.invoke(iTarget, iArgs);
		}
		public virtual void enterCall(System.Object iCaller, System.String iCallerMethod, System.Object iTarget, System.String iMethodName)
		{
			if ((_mode & (CALLS_TRACKING | STATS_TRACKING)) != 0)
			{
				CATThreadNode thrNode = getThreadNode();
				// The new node hangs under the thread's current node, so nested calls nest in the
				// tree. A null caller or target gives a null class name.
				CATCallNode callNode = new CATCallNode(thrNode.getCurNode(), iCaller != null ? com.ms.vjsharp.lang.ObjectImpl.getClass(iCaller).getName() : null, iCallerMethod, iTarget != null ? com.ms.vjsharp.lang.ObjectImpl.getClass(iTarget).getName() : null, iMethodName);
				callNode.start();
				thrNode.enterBranch(callNode);
			}
		}
		public virtual void exitCall()
		{
			exitCall(null);
		}
		public virtual void exitCall(java.lang.Throwable iThrow)
		{
			if ((_mode & (CALLS_TRACKING | STATS_TRACKING)) != 0)
			{
				CATThreadNode thrNode = getThreadNode();
				// enterCall and exitCall must pair up on the same thread, because the node left
				// here is the one the matching enterCall made current.
				thrNode.getCurNode().stop();
				if (thrNode.getCurNode() is CATCallNode)
				{
					CATCallNode callNode = (CATCallNode) thrNode.getCurNode();
					if ((_mode & CALLS_TRACKING) != 0 && iThrow != null)
						callNode.setException(iThrow);
					if ((_mode & STATS_TRACKING) != 0)
					{
						CATClassStat classStat = (CATClassStat) _classesTable.get(callNode.getClassName());
						if (classStat == null)
						{
							classStat = new CATClassStat(callNode.getClassName());
							// The node is stopped above, so its times are final here.
							classStat.methodCalled(callNode.getMethodName(), callNode.getInclusiveTime(), callNode.getExclusiveTime());
							_classesTable.put(callNode.getClassName(), classStat);
						}
						else
							classStat.methodCalled(callNode.getMethodName(), callNode.getInclusiveTime(), callNode.getExclusiveTime());
					}
				}
				// With calls tracked, the finished node stays in the tree. In stats-only mode it
				// is removed once its times are counted, so the tree holds only calls still open.
				if ((_mode & CALLS_TRACKING) != 0)
					thrNode.exitBranch();
				else
					thrNode.destroyBranch();
			}
		}
		public virtual System.Boolean isTrackingObjects()
		{
			return isTracking(OBJECTS_TRACKING);
		}
		public static System.Object trackObject(CATSession iSession, System.Object iObj)
		{
			CATCallTracker tracker = getTracker(iSession);
			if (tracker != null && tracker.isTrackingObjects())
				return new CATCallTracker.ObjectSticker(tracker, iObj);
			else
				return null;
		}
		public virtual void objCreated(System.Object iObj)
		{
			if ((_mode & OBJECTS_TRACKING) != 0)
			{
				System.String className = com.ms.vjsharp.lang.ObjectImpl.getClass(iObj).getName();
				CATClassStat classStat = (CATClassStat) _classesTable.get(className);
				if (classStat == null)
				{
					classStat = new CATClassStat(className);
					classStat.objCreated();
					_classesTable.put(className, classStat);
				}
				else
					classStat.objCreated();
			}
		}
		public virtual void objDestroyed(System.Object iObj)
		{
			if ((_mode & OBJECTS_TRACKING) != 0)
			{
				System.String className = com.ms.vjsharp.lang.ObjectImpl.getClass(iObj).getName();
				CATClassStat classStat = (CATClassStat) _classesTable.get(className);
				if (classStat == null)
					java.lang.System.@out.println("!!! Warning from CATTCallsTracker: Object [" + className + "] is being destroyed but was never created");
				else
				{
					classStat.objDestroyed();
					// Prints when the count drops to exactly -1, and not at -2 or below.
					if (classStat.getCount() == -1)
						java.lang.System.@out.println("!!! Warning from CATTCallsTracker: More [" + className + "] have been destroyed than created");
				}
			}
		}
		public virtual CATPerfoNode getCallsRootNode()
		{
			// The tree also exists in stats-only mode but is exposed only when calls are tracked.
			if ((_mode & CALLS_TRACKING) != 0)
				return _callsNode;
			else
				return null;
		}
		public virtual java.util.Enumeration getClassesStats()
		{
			return _classesTable.elements();
		}
		private CATThreadNode getThreadNode()
		{
			java.lang.Thread curThread = java.lang.Thread.currentThread();
			CATThreadNode node = (CATThreadNode) _threadToNode.get(curThread);
			// The first call on a thread creates its branch, named after the thread, under the
			// root.
			if (node == null)
			{
				node = new CATThreadNode(_callsNode, curThread.getName());
				_threadToNode.put(curThread, node);
				_callsNode.addChild(node);
			}
			return node;
		}
		/// <summary>
		/// The Mode attribute lets load rebuild the same flags. The writer is flushed but the
		/// stream is not closed.
		/// </summary>
		[JavaThrownExceptions("1;java/io/IOException;")]
		public virtual void save(java.io.OutputStream iOutput, System.String iComment)
		{
			CATXMLNode root = new CATXMLNode("Tracker Results");
			root.setAttr("Mode", com.ms.vjsharp.lang.StringImpl.valueOf(_mode));
			if (iComment != null)
				root.setAttr("Comment", iComment);
			if ((_mode & CALLS_TRACKING) != 0)
				root.addNode(_callsNode.toXML());
			if ((_mode & (STATS_TRACKING | OBJECTS_TRACKING)) != 0)
			{
				CATXMLNode stats = new CATXMLNode("ClassesStats");
				root.addNode(stats);
				java.util.Enumeration statsEnum = getClassesStats();
				for (; statsEnum.hasMoreElements(); )
				{
					CATClassStat stat = (CATClassStat) statsEnum.nextElement();
					stats.addNode(stat.toXML());
				}
			}
			java.io.OutputStreamWriter oWriter = new java.io.OutputStreamWriter(iOutput);
			root.streamNode(oWriter, " ");
			oWriter.flush();
		}
		[JavaThrownExceptions("1;java/io/IOException;")]
		public static CATCallTracker load(java.io.InputStream iInput)
		{
			CATXMLNode root = CATXMLNode.createNode(new java.io.InputStreamReader(iInput));
			// A loaded tracker has no session, is inactive, and keeps only the class statistics;
			// the call tree is not read back, so that of a calls-tracking mode starts empty.
			CATCallTracker newTracker = new CATCallTracker(null, java.lang.Integer.parseInt(root.getAttr("Mode", "0")));
			java.util.Enumeration children = root.getChildren();
			for (; children.hasMoreElements(); )
			{
				CATXMLNode node = (CATXMLNode) children.nextElement();
				// Only ClassesStats children are read. A fresh table replaces any the constructor
				// made, and each stat is keyed by its own class name.
				if (node.tagIs("ClassesStats"))
				{
					newTracker._classesTable = new java.util.Hashtable();
					java.util.Enumeration statsEnum = node.getChildren();
					for (; statsEnum.hasMoreElements(); )
					{
						CATXMLNode child = (CATXMLNode) statsEnum.nextElement();
						CATClassStat stat = CATClassStat.fromXML(child);
						newTracker._classesTable.put(stat.getClassName(), stat);
					}
				}
			}
			return newTracker;
		}
		/// <summary>
		/// Counts a creation for iObj's class on construction and a destruction only when the
		/// garbage collector finalizes the sticker, so the destroyed counts lag until collection
		/// runs.
		/// </summary>
		public class ObjectSticker
		{
			// Instance variables
			private System.Object _obj;
			private CATCallTracker _tracker;
			public ObjectSticker(CATCallTracker iTracker, System.Object iObj) : base()
			{
				_tracker = iTracker;
				_obj = iObj;
				_tracker.objCreated(_obj);
			}
			// the sticker dies with its holder: one destroyed object of the class
			~ObjectSticker()
			{
				_tracker.objDestroyed(_obj);
			}
		}
	}
}
