/*
 * Builds the service-directory pages of a dialog: a controller holding a publish tab and an
 * inquiry tab, the handlers behind those tabs, and a one-column table model listing interfaces.
 * The inquiry dialog keeps a table of service infos in the session under a key prefixed with its
 * own path. The interface model, the interface combo box and the feedback label all read that one
 * cached table. The environment and the message catalog come from the current CATSession through
 * static helpers on the controller; these trace an error and return null when anything is missing,
 * and their callers test for null. Publishing and unpublishing call InternalServiceManager
 * directly and report the elapsed milliseconds in a feedback label.
 */
using System;
using System.Text;
using com.quavanex.catjdialog;
using com.quavanex.catjsystem;
using com.quavanex.catjwsinfra.directory;
using com.quavanex.catjwsinfra;
using System.Diagnostics;
using com.ms.vjsharp.lang;
using com.quavanex.catjsystem.catjsyenv;
namespace com.quavanex.catjwsnameserver.catjwsservicedirectoryui
{
//	*********************************************************
//	                      SortUtility class
//	*********************************************************
	public class SortUtility
	{
		// A standard array sorting algorithm
		[com.ms.vjsharp.cor.JavaFlags(25)]
		public static void sort(string[] stringArray)
		{
			// Array.Sort on strings uses the default, culture-sensitive string comparer and puts
			// null elements first. A null array throws rather than being ignored.
			System.Array.Sort(stringArray);
		}
		public SortUtility()
		{
		}
		
		
		/// <summary>
		/// ObjectImpl.clone is called before base.MemberwiseClone, which returns a shallow
		/// field-by-field copy of this instance.
		/// </summary>
		[com.ms.vjsharp.cor.JavaFlags(4227077)]
		[com.ms.vjsharp.cor.JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
		public virtual object MemberwiseClone()
		{
			com.ms.vjsharp.lang.ObjectImpl.clone(this);
			return base.MemberwiseClone();
		}
		
		[com.ms.vjsharp.cor.JavaFlags(4227073)]
		public override string ToString()
		{
			return com.ms.vjsharp.lang.ObjectImpl.jloToString(this);
		}
	}
	
//	*********************************************************
//	                      InterfaceInfoModel class
//	*********************************************************
	public sealed class InterfaceInfoModel:CATKeyTableModel
	{
		/// <summary>
		/// This is the inquiry dialog whose session cache holds the service-info table; every key
		/// and cell query reads that table through it.
		/// </summary>
		private ServiceDirectoryInquiry _parent = null;
		
		
		
		//  Duration in ms of the UDDI query
		
		private long _queryDuration;
		public InterfaceInfoModel(ServiceDirectoryInquiry parent):base()
		{
			
			// -1 marks the duration as not measured. updateFeedbackLabel skips -1 when it adds up
			// the query times.
			_queryDuration = -1L;
			_parent = parent;
		}
		
		public long getQueryDuration()
		{
			return _queryDuration;
		}
		
		
		
		//@overload
		public override int getColumnCount()
		{
			return 1;
		}
		
		//@overload
		public override int getColumnWidth(int iColumn)
		{
			// Column 0 gets a width of 50. Any other column falls back to the base model's width.
			if (iColumn == 0)
				return 50;
			
			return base.getColumnWidth(iColumn);
		}
		
		//@overload
		public override int getColumnAlignment(int iColumn)
		{
			return 0;
		}
		
		//@overload
		public override string getColumnTitle(int iColumn)
		{
			if (iColumn == 0)
			{
				// An empty title is shown when no catalog can be reached. Otherwise the catalog is
				// asked once for the null test and again for the text.
				return (ServiceDirectoryController.getMessageCatalog() == null)?"":ServiceDirectoryController.getMessageCatalog().get(ServiceDirectoryInquiry.CATALOG_NAME, "Interface.Name");
			}
			return "";
		}
		
		//@overload
		public override int getKeyCount()
		{
			// Counts distinct interface ids among the cached service infos. A second service with
			// the same interface id overwrites the first entry, so it adds nothing to the count.
			java.util.Hashtable implementations = (java.util.Hashtable) _parent.restoreFromCache(ServiceDirectoryInquiry.CACHED_DATA_KEY_IMPLEMENTATIONS);
			java.util.Hashtable interfaces = new java.util.Hashtable();
			
			if (implementations != null)
			{
				java.util.Enumeration enumeration = implementations.elements();
				while (enumeration.hasMoreElements())
				{
					ServiceInfo si = (ServiceInfo) enumeration.nextElement();
					InterfaceInfo ii = (si == null)?null:si.getInterface();
					if (ii != null)
						interfaces.put(ii.getInterfaceId(), ii);
				}
			}
			
			if (interfaces != null)
			{
				int size = interfaces.size();
				// An empty set reports 1, not 0. For example, no cached infos gives size 0 and
				// returns 1, so the table still gets one row; for that row getCell falls back to
				// the "NoData" text.
				return (size == 0)?size + 1:size;
			}
			
			return 1;
		}
		
		//@overload
		public override void  getKeys(int offset, string[] oKeys)
		{
			// Unlike getKeyCount, this map pairs each interface id with the id of a service that
			// exposes it. When several services share an interface id, the last one enumerated
			// wins.
			java.util.Hashtable implementations = (java.util.Hashtable) _parent.restoreFromCache(ServiceDirectoryInquiry.CACHED_DATA_KEY_IMPLEMENTATIONS);
			java.util.Hashtable interfaces = null;
			
			if (implementations != null)
			{
				interfaces = new java.util.Hashtable();
				java.util.Enumeration enumeration = implementations.elements();
				while (enumeration.hasMoreElements())
				{
					ServiceInfo si = (ServiceInfo) enumeration.nextElement();
					InterfaceInfo ii = (si == null)?null:si.getInterface();
					if (ii != null)
						interfaces.put(ii.getInterfaceId(), si.getServiceId());
				}
			}
			
			
			if (interfaces != null)
			{
				int i = 0;
				int j = 0;
				java.util.Enumeration enumeration = interfaces.keys();
				while (enumeration.hasMoreElements())
				{
					System.String key = ((System.String) enumeration.nextElement());
					// i counts every entry in hashtable enumeration order, and j counts the slots
					// filled. Entries before offset are skipped, and filling stops when oKeys is
					// full. Example: 5 interfaces, offset 2 and oKeys.Length 2 fill slots with the
					// 3rd and 4th entries enumerated.
					if (i >= offset && j < oKeys.Length)
						oKeys[j++] = key + ";" + interfaces.get(key);
					i++;
				}
				
				// Sorting runs only over the slots this call filled, so slots left null
				// when fewer interfaces remain than oKeys.Length stay at the end.
				System.Array.Sort(oKeys, 0, j);
				
				for (int index = 0; index < oKeys.Length; index++)
				{
					System.String key = oKeys[index];
					if (key != null)
					{
						// Cutting at the first ';' leaves the service id. For example, "IOrder;s7"
						// becomes "s7", and getCell later looks that key up in the cached table.
						int separator = key.IndexOf(';');
						if (separator != - 1)
							oKeys[index] = key.Substring(separator + 1);
					}
				}
			}
		}
		
		//@overload
		public override string getCell(string iKey, int iColumn)
		{
			CATMessageCatalog mc = ServiceDirectoryController.getMessageCatalog();
			java.util.Hashtable implementations = (java.util.Hashtable) _parent.restoreFromCache(ServiceDirectoryInquiry.CACHED_DATA_KEY_IMPLEMENTATIONS);
			
			if (implementations != null && iKey != null)
			{
				// iKey is one of the service ids produced by getKeys. The row shows the interface
				// id of that service.
				ServiceInfo si = (ServiceInfo) implementations.get(iKey);
				if (si != null)
				{
					InterfaceInfo ii = si.getInterface();
					if (ii != null)
						if (iColumn == 0)
							if (ii.getInterfaceId() != null)
								return ii.getInterfaceId();
				}
			}
			
			// Reached for a null key, a missing cache entry, a missing service or interface, a
			// column other than 0, or a null interface id. It shows the catalog's "NoData" text,
			// or an empty string when there is no catalog.
			return (mc == null)?"":mc.get(ServiceDirectoryInquiry.CATALOG_NAME, "NoData");
		}
		
		[com.ms.vjsharp.cor.JavaFlags(4227077)]
		[com.ms.vjsharp.cor.JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
		public override object MemberwiseClone()
		{
			// A shallow copy shares _parent with the original, so the clone reads the same
			// dialog's cache.
			com.ms.vjsharp.lang.ObjectImpl.clone(this);
			return base.MemberwiseClone();
		}
		
		[com.ms.vjsharp.cor.JavaFlags(4227073)]
		public override string ToString()
		{
			// Delegates the text form to ObjectImpl.jloToString.
			return com.ms.vjsharp.lang.ObjectImpl.jloToString(this);
		}
	}
	
//	*********************************************************
//	              ServiceDirectoryController class
//	*********************************************************
	public class ServiceDirectoryController:CATUserDialog
	{
		/// <summary> Trace for WS NameServer Services </summary>
		public static com.quavanex.catjsystem.CATTrace SERVICE_DIRECTORY_TRACE = com.quavanex.catjsystem.CATTrace.getTrace("WSNameServer");
		
		/// <summary> The id of the property used to store the service directory in the CATSession </summary>
		
		public const System.String SERVICE_DIRECTORY_PROPERTY = "CATJWSServiceDirectory";
		
		/// <summary> User dialog for publish </summary>
		public CATUserDialog _userDialogPublish = null;
		
		/// <summary> User dialog for inquiry </summary>
		public CATUserDialog _userDialogInquiry = null;
		
		/// <summary> Tab framework </summary>
		public CATTabPage _tabPage = null;
		
		/// <summary> The default constructor </summary>
		public ServiceDirectoryController()
		{
		}
		
		/// <summary> Initializes the CATUserDialog </summary>
		public ServiceDirectoryController(CATDialog iParent, System.String iName):base(iParent, iName, "ServiceDirectory")
		{
		}
		
		public virtual void  onCreate(CATDialog iDialog, CATNotification iNotification, System.Object iData)
		{
			// The inquiry tab is hidden by default. Only the UnlockServiceDirectoryPane
			// environment value keeps it.
			bool lockPane = true;
			
			//  Check environment variable to see if the inquiry pane has to be unlocked
			CATEnvironment env = ServiceDirectoryController.getEnvironment();
			
			if (env != null)
			{
				System.String unlockValue = env.getValue("UnlockServiceDirectoryPane", "");
				// The value is trimmed and compared without case, so " TRUE " unlocks the pane. A
				// missing value defaults to "" and leaves the pane locked, as does a null
				// environment.
				if (StringImpl.equalsIgnoreCase(StringImpl.trim(unlockValue), "true"))
					lockPane = false;
			}
			
			if (lockPane)
				_tabPage.removeTab("UserDialogInquiry");
		}
		
		public virtual void  onTabActivated(CATDialog iDialog, CATNotification iNotification, System.Object iData)
		{
			System.String tabName = ((CATTabPage) iDialog).getSelection();
			
			// Selecting either tab refreshes the labels of both tabs. This needs
			// _userDialogPublish and _userDialogInquiry to be set and to be of those two types;
			// otherwise the casts fail.
			if (StringImpl.equals("UserDialogPublish", tabName) || StringImpl.equals("UserDialogInquiry", tabName))
			{
				((ServiceDirectoryPublish) _userDialogPublish).updateLabels();
				((ServiceDirectoryInquiry) _userDialogInquiry).updateLabels();
			}
		}
		
		public static CATEnvironment getEnvironment()
		{
			// Returns null when there is no current session or the session has no environment.
			// Each of those cases is traced as an error, and callers handle the null.
			CATSession session = CATSession.getCurrentSession();
			CATEnvironment catEnvironment = null;
			if (session != null)
			{
				catEnvironment = session.getEnv();
				if (catEnvironment == null)
					TraceUtils.traceError(ServiceDirectoryController.SERVICE_DIRECTORY_TRACE, "CATEnvironment is null");
			}
			else
				TraceUtils.traceError(ServiceDirectoryController.SERVICE_DIRECTORY_TRACE, "CATSession is null");
			
			return catEnvironment;
		}
		
		public static CATMessageCatalog getMessageCatalog()
		{
			// Same lookup pattern as getEnvironment, but for the message catalog; it returns null
			// after tracing an error.
			CATSession session = CATSession.getCurrentSession();
			CATMessageCatalog catMessageCatalog = null;
			if (session != null)
			{
				catMessageCatalog = session.getMessageCatalog();
				if (catMessageCatalog == null)
					TraceUtils.traceError(ServiceDirectoryController.SERVICE_DIRECTORY_TRACE, "CATMessageCatalog is null");
			}
			else
				TraceUtils.traceError(ServiceDirectoryController.SERVICE_DIRECTORY_TRACE, "CATSession is null");
			
			return catMessageCatalog;
		}
		
		public static void  updateServiceDirectory()
		{
			CATSession session = CATSession.getCurrentSession();
			if (session == null)
			{
				TraceUtils.traceError(ServiceDirectoryController.SERVICE_DIRECTORY_TRACE, "CATSession is null");
				return ;
			}
			// A failure here is traced and not rethrown, so the proxy lookup below still runs.
			try
			{
				InternalServiceManager.setServiceDirectory(session);
			}
			catch (System.Exception e)
			{
				java.lang.Throwable th = ThrowableWrapper.wrapThrowable(e);
				TraceUtils.traceException(ServiceDirectoryController.SERVICE_DIRECTORY_TRACE, th);
			}
			
			// Get the service directory
			IServiceDirectory iService = (IServiceDirectory) session.getProperty(SERVICE_DIRECTORY_PROPERTY);
			// The proxy is looked up only when the session holds none yet; a later call keeps the
			// cached one.
			if (iService == null)
			{
				try
				{
					// The proxy is stored in the session under SERVICE_DIRECTORY_PROPERTY only
					// when the lookup returns one. A null result leaves the session unchanged, so
					// the next call tries again.
					iService = (IServiceDirectory) CATServiceManager.getInstance().findService("CATServiceDirectory");
					// Cache the proxy of the service directory
					if (iService != null)
						session.setProperty(SERVICE_DIRECTORY_PROPERTY, iService);
				}
				catch (System.Exception catw)
				{
					java.lang.Throwable th = ThrowableWrapper.wrapThrowable(catw);
					// On failure nothing is cached. Only the local variable is cleared.
					iService = null;
					TraceUtils.traceException(ServiceDirectoryController.SERVICE_DIRECTORY_TRACE, th);
					TraceUtils.traceError(ServiceDirectoryController.SERVICE_DIRECTORY_TRACE, "Unable to create the proxy used to query the service directory");
				}
			}
		}
		
		[com.ms.vjsharp.cor.JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
		[com.ms.vjsharp.cor.JavaFlags(4227077)]
		public override object MemberwiseClone()
		{
			com.ms.vjsharp.lang.ObjectImpl.clone(this);
			return base.MemberwiseClone();
		}
	}
	
//	*********************************************************
//	                 ServiceDirectoryInquiry class
//	*********************************************************
	public class ServiceDirectoryInquiry:CATUserDialog
	{
		public const System.String CATALOG_NAME = "ServiceDirectoryInquiry";
		
		public const System.String CACHED_DATA_KEY_IMPLEMENTATIONS = "ServiceInfos";
		
		public CATLabel _labelServiceDirectoryUriValue = null;
		
		public CATTable _tableInterfaces = null;
		
		public CATWebPartFrame _webPartFrameImplementations = null;
		
		public CATTable _tableImplementations = null;
		
		public CATComboBox _comboBoxInterfaces = null;
		
		public CATLabel _labelFeedback = null;
		public ServiceDirectoryInquiry():base()
		{
		}
		
		
		/// <summary> Initializes the CATUserDialog </summary>
		public ServiceDirectoryInquiry(CATDialog iParent, System.String iName):base(iParent, iName, "ServiceDirectoryInquiry")
		{
		}
		
		public virtual void  cacheData(System.String key, System.Object data)
		{
			CATSession session = this.getSession();
			// The key is the dialog path, '&' and the given key. For path P and key "ServiceInfos"
			// the session property is "P&ServiceInfos", so each dialog path has its own cache
			// entry.
			session.setProperty(this.getPath() + "&" + key, data);
		}
		
		public virtual System.Object restoreFromCache(System.String key)
		{
			CATSession session = this.getSession();
			return session.getProperty(this.getPath() + "&" + key);
		}
		
		public virtual void  updateLabels()
		{
			CATEnvironment env = ServiceDirectoryController.getEnvironment();
			// The URI is read from the environment value named by the controller's
			// SERVICE_DIRECTORY_PROPERTY. When it is absent, the label shows a catalog placeholder
			// text instead.
			System.String uri = (env == null)?null:env.getValue(ServiceDirectoryController.SERVICE_DIRECTORY_PROPERTY, null);
			CATMessageCatalog mc = ServiceDirectoryController.getMessageCatalog();
			if (uri == null)
				uri = (mc == null)?"":mc.get(ServiceDirectoryInquiry.CATALOG_NAME, "FrameServiceDirectoryInfo.LabelServiceDirectoryUriValue.Title");
			
			_labelServiceDirectoryUriValue.setTitle(uri);
			
			// Any earlier feedback is cleared to a single space.
			_labelFeedback.setTitle(" ");
		}
		
		private void  updateFeedbackLabel()
		{
			System.Text.StringBuilder feedback = new System.Text.StringBuilder();
			
			InterfaceInfoModel iModel = (InterfaceInfoModel) _tableInterfaces.getKeyModel();
			ServiceInfoModel sModel = (ServiceInfoModel) _tableImplementations.getKeyModel();
			
			// Adds up the measured durations of both models and skips any that are still -1. For
			// example, 120 and -1 give 120, and the label reads the catalog prefix followed by
			// "120 ms". A total of 0 leaves out the duration text.
			long duration = 0;
			
			if (iModel.getQueryDuration() != - 1)
				duration += iModel.getQueryDuration();
			if (sModel.getQueryDuration() != - 1)
				duration += sModel.getQueryDuration();
			
			CATMessageCatalog mc = ServiceDirectoryController.getMessageCatalog();
			if (mc != null && duration != 0)
			{
				feedback.Append(mc.get(ServiceDirectoryInquiry.CATALOG_NAME, "LabelFeedback.Title.QueryDuration"));
				feedback.Append(duration + " ms");
			}
			
			
			java.util.Hashtable implementations = (java.util.Hashtable) restoreFromCache(CACHED_DATA_KEY_IMPLEMENTATIONS);
			if (implementations != null)
			{
				// " / " separates the counts from the duration text only when duration text was
				// written.
				if (feedback.Length > 0)
					feedback.Append(" / ");
				
				// The interface count comes from the interface model's getKeyCount; the
				// implementation count is the size of the cached table.
				feedback.Append("Interfaces(" + iModel.getKeyCount() + "), ");
				feedback.Append("Implementations(" + implementations.size() + ")");
			}
			
			_labelFeedback.setTitle(feedback.ToString());
			
			TraceUtils.traceInfo(ServiceDirectoryController.SERVICE_DIRECTORY_TRACE, "Feedback: " + feedback);
		}
		
		private void  updateInterfaceList()
		{
			java.util.Hashtable implementations = (java.util.Hashtable) restoreFromCache(ServiceDirectoryInquiry.CACHED_DATA_KEY_IMPLEMENTATIONS);
			java.util.Hashtable interfaces = new java.util.Hashtable();
			
			if (implementations != null)
			{
				java.util.Enumeration enumeration = implementations.elements();
				while (enumeration.hasMoreElements())
				{
					ServiceInfo si = (ServiceInfo) enumeration.nextElement();
					InterfaceInfo ii = (si == null)?null:si.getInterface();
					if (ii != null)
						interfaces.put(ii.getInterfaceId(), ii);
				}
			}
			
			CATMessageCatalog mc = ServiceDirectoryController.getMessageCatalog();
			// The array has one slot more than there are distinct interface ids. Slot 0 receives
			// the catalog's DefaultFilter entry and stays null when no catalog is available.
			int size = (interfaces == null)?1:interfaces.size() + 1;
			System.String[] its = new System.String[size];
			if (mc != null && mc.get(ServiceDirectoryInquiry.CATALOG_NAME, "DefaultFilter") != null)
				its[0] = mc.get(ServiceDirectoryInquiry.CATALOG_NAME, "DefaultFilter");
			
			if (interfaces != null)
			{
				int i = 1;
				java.util.Enumeration enumeration = interfaces.elements();
				while (enumeration.hasMoreElements())
				{
					InterfaceInfo ii = (InterfaceInfo) enumeration.nextElement();
					its[i++] = (ii == null)?"":ii.getInterfaceId();
				}
			}
			
			// The whole array is sorted, the filter entry included, so that entry lands wherever
			// its text sorts. A null slot 0 sorts first.
			SortUtility.sort(its);
			
			// The selection is restored by index, not by text. After the list is rebuilt, the same
			// index may point to a different interface.
			int selectionIndex = _comboBoxInterfaces.getSelectionIndex();
			_comboBoxInterfaces.setItemList(its);
			_comboBoxInterfaces.setSelection(selectionIndex);
		}
		
		public virtual void  onCreate(CATDialog iDialog, CATNotification iNotification, System.Object iData)
		{
			// Models are created only when the tables have none. They are built with this dialog
			// as parent so they can read its session cache.
			InterfaceInfoModel iModel = (InterfaceInfoModel) _tableInterfaces.getKeyModel();
			if (iModel == null)
			{
				iModel = new InterfaceInfoModel(this);
				_tableInterfaces.setKeyModel(iModel);
			}
			
			ServiceInfoModel sModel = (ServiceInfoModel) _tableImplementations.getKeyModel();
			if (sModel == null)
			{
				sModel = new ServiceInfoModel(this);
				_tableImplementations.setKeyModel(sModel);
			}
			
			updateLabels();
		}
		
		public virtual void  onButtonQueryActivated(CATDialog iDialog, CATNotification iNotification, System.Object iData)
		{
			// Both models are refreshed first. The combo list and the feedback label are rebuilt
			// afterwards from the cached table and from the models' durations.
			InterfaceInfoModel iModel = (InterfaceInfoModel) _tableInterfaces.getKeyModel();
			iModel.refreshContent();
			
			ServiceInfoModel sModel = (ServiceInfoModel) _tableImplementations.getKeyModel();
			sModel.refreshContent();
			
			updateInterfaceList();
			updateFeedbackLabel();
		}
		
		public virtual void  onComboActivated(CATDialog iDialog, CATNotification iNotification, System.Object iData)
		{
			System.String interfaceName = ((CATComboBox) iDialog).getSelection();
			TraceUtils.traceInfo(ServiceDirectoryController.SERVICE_DIRECTORY_TRACE, "Selected interface name: " + interfaceName);
			
			ServiceInfoModel sModel = (ServiceInfoModel) _tableImplementations.getKeyModel();
			
			CATMessageCatalog mc = ServiceDirectoryController.getMessageCatalog();
			// Choosing the DefaultFilter text clears the filter. Any other selection, null
			// included, is passed on as the filter.
			if (interfaceName != null && mc != null && StringImpl.equals(interfaceName, mc.get(ServiceDirectoryInquiry.CATALOG_NAME, "DefaultFilter")))
				sModel.setFilter(null);
			else
				sModel.setFilter(interfaceName);
			
			sModel.refreshContent();
			updateFeedbackLabel();
		}
		
		public virtual void  onTableInterfacesCellSelect(CATDialog iDialog, CATNotification iNotification, System.Object iData)
		{
			CATCellSelection cs = ((CATTable) iDialog).getSelection();
			// Only a click in column 2 with a key triggers the refresh. Any exception in that path
			// is traced and swallowed.
			if (cs != null && cs._key != null && cs._column == 2)
			{
				try
				{
					TraceUtils.traceInfo(ServiceDirectoryController.SERVICE_DIRECTORY_TRACE, "Unpublishing interface... / Interface ID: " + cs._key);
					InterfaceInfoModel iModel = (InterfaceInfoModel) _tableInterfaces.getKeyModel();
					iModel.refreshContent();
					updateFeedbackLabel();
				}
				catch (System.Exception e)
				{
					java.lang.Throwable th = ThrowableWrapper.wrapThrowable(e);
					TraceUtils.traceError(ServiceDirectoryController.SERVICE_DIRECTORY_TRACE, "UDDI query failed");
					TraceUtils.traceException(ServiceDirectoryController.SERVICE_DIRECTORY_TRACE, th);
				}
			}
			((CATTable) iDialog).setSelectedKeys(null);
			((CATTable) iDialog).setSelection(null);
		}
		
		public virtual void  onTableImplementationsCellSelect(CATDialog iDialog, CATNotification iNotification, System.Object iData)
		{
			CATCellSelection cs = ((CATTable) iDialog).getSelection();
			// Column 3 here plays the role column 2 plays in the interface table. The refresh also
			// rebuilds the interface combo list and then the feedback label.
			if (cs != null && cs._key != null && cs._column == 3)
			{
				try
				{
					TraceUtils.traceInfo(ServiceDirectoryController.SERVICE_DIRECTORY_TRACE, "Unpublishing implementation... / Implementation ID: " + cs._key);
					ServiceInfoModel sModel = (ServiceInfoModel) _tableImplementations.getKeyModel();
					sModel.refreshContent();
					updateInterfaceList();
					updateFeedbackLabel();
				}
				catch (System.Exception e)
				{
					java.lang.Throwable th = ThrowableWrapper.wrapThrowable(e);
					TraceUtils.traceError(ServiceDirectoryController.SERVICE_DIRECTORY_TRACE, "UDDI query failed");
					TraceUtils.traceException(ServiceDirectoryController.SERVICE_DIRECTORY_TRACE, th);
				}
			}
			((CATTable) iDialog).setSelectedKeys(null);
			((CATTable) iDialog).setSelection(null);
		}
		
		[com.ms.vjsharp.cor.JavaFlags(4227077)]
		[com.ms.vjsharp.cor.JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
		public override object MemberwiseClone()
		{
			com.ms.vjsharp.lang.ObjectImpl.clone(this);
			return base.MemberwiseClone();
		}
	}
	
//	*********************************************************
//	                 ServiceDirectoryPublish class
//	*********************************************************
	public class ServiceDirectoryPublish:CATUserDialog
	{
		public const System.String CATALOG_NAME = "ServiceDirectoryPublish";
		
		
		public CATLabel _labelServiceDirectoryUriValue = null;
		
		public CATLabel _labelFeedback = null;
		
		public CATButton _publishButton = null;
		public CATButton _unpublishButton = null;
		public ServiceDirectoryPublish():base()
		{
		}
		
		
		
		/// <summary> Initializes the CATUserDialog </summary>
		public ServiceDirectoryPublish(CATDialog iParent, System.String iName):base(iParent, iName, "ServiceDirectoryPublish")
		{
		}
		
		public virtual void  updateLabels()
		{
			CATEnvironment env = ServiceDirectoryController.getEnvironment();
			System.String uri = (env == null)?null:env.getValue(ServiceDirectoryController.SERVICE_DIRECTORY_PROPERTY, null);
			CATMessageCatalog mc = ServiceDirectoryController.getMessageCatalog();
			if (uri == null)
			{
				uri = (mc == null)?"":mc.get(ServiceDirectoryPublish.CATALOG_NAME, "FrameServiceDirectoryInfo.LabelServiceDirectoryUriValue.Title");
				// Without a directory URI both buttons are disabled. They are enabled again only
				// when a later updateLabels call finds the value.
				_publishButton.setEnable(false);
				_unpublishButton.setEnable(false);
			}
			else
			{
				_publishButton.setEnable(true);
				_unpublishButton.setEnable(true);
			}
			
			_labelServiceDirectoryUriValue.setTitle(uri);
			_labelFeedback.setTitle(" ");
		}
		
		public virtual void  onCreate(CATDialog iDialog, CATNotification iNotification, System.Object iData)
		{
			updateLabels();
		}
		
		public virtual void  onPublishAll(CATDialog iDialog, CATNotification iNotification, System.Object iData)
		{
			CATMessageCatalog mc = ServiceDirectoryController.getMessageCatalog();
			try
			{
				// Milliseconds are taken as DateTime.Now ticks divided by 10,000 ticks per
				// millisecond. The difference between the two readings is the reported duration.
				long startTime = System.DateTime.Now.Ticks / System.TimeSpan.TicksPerMillisecond;
				// Publishing JWS services
				InternalServiceManager.publishServices(iDialog.getSession());
				TraceUtils.traceInfo(ServiceDirectoryController.SERVICE_DIRECTORY_TRACE, "Publishing services...");
				long endTime = System.DateTime.Now.Ticks / System.TimeSpan.TicksPerMillisecond;
				
				// The conditional binds more loosely than '+', so the duration suffix is added
				// only in the catalog branch. For example, a 250 ms publish shows the success text
				// followed by "250 ms", and a null catalog shows a single space.
				_labelFeedback.setTitle((mc == null)?" ":mc.get(ServiceDirectoryPublish.CATALOG_NAME, "LabelFeedback.Title.PublishSuccess") + (endTime - startTime) + " ms");
				TraceUtils.traceInfo(ServiceDirectoryController.SERVICE_DIRECTORY_TRACE, "Publish process duration: " + (endTime - startTime) + " ms");
			}
			catch (System.Exception e)
			{
				java.lang.Throwable th = ThrowableWrapper.wrapThrowable(e);
				// On failure the label shows the catalog failure text, or a single space without a
				// catalog. The exception is traced, not rethrown.
				_labelFeedback.setTitle((mc == null)?" ":mc.get(ServiceDirectoryPublish.CATALOG_NAME, "LabelFeedback.Title.PublishFailure"));
				TraceUtils.traceError(ServiceDirectoryController.SERVICE_DIRECTORY_TRACE, "Publish failed");
				TraceUtils.traceException(ServiceDirectoryController.SERVICE_DIRECTORY_TRACE, th);
			}
		}
		
		public virtual void  onUnpublishAll(CATDialog iDialog, CATNotification iNotification, System.Object iData)
		{
			CATMessageCatalog mc = ServiceDirectoryController.getMessageCatalog();
			try
			{
				long startTime = System.DateTime.Now.Ticks / System.TimeSpan.TicksPerMillisecond;
				// Timed and reported the same way as onPublishAll, with the unpublish success and
				// failure texts.
				InternalServiceManager.unpublishServices(iDialog.getSession());
				TraceUtils.traceInfo(ServiceDirectoryController.SERVICE_DIRECTORY_TRACE, "Unpublishing services...");
				long endTime = System.DateTime.Now.Ticks / System.TimeSpan.TicksPerMillisecond;
				
				_labelFeedback.setTitle((mc == null)?" ":mc.get(ServiceDirectoryPublish.CATALOG_NAME, "LabelFeedback.Title.UnpublishSuccess") + (endTime - startTime) + " ms");
				TraceUtils.traceInfo(ServiceDirectoryController.SERVICE_DIRECTORY_TRACE, "Unpublish process duration: " + (endTime - startTime) + " ms");
			}
			catch (System.Exception e)
			{
				java.lang.Throwable th = ThrowableWrapper.wrapThrowable(e);
				_labelFeedback.setTitle((mc == null)?" ":mc.get(ServiceDirectoryPublish.CATALOG_NAME, "LabelFeedback.Title.UnpublishFailure"));
				TraceUtils.traceError(ServiceDirectoryController.SERVICE_DIRECTORY_TRACE, "Unpublish failed");
				TraceUtils.traceException(ServiceDirectoryController.SERVICE_DIRECTORY_TRACE, th);
			}
		}
		
		[com.ms.vjsharp.cor.JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
		[com.ms.vjsharp.cor.JavaFlags(4227077)]
		public override object MemberwiseClone()
		{
			com.ms.vjsharp.lang.ObjectImpl.clone(this);
			return base.MemberwiseClone();
		}
	}
}
