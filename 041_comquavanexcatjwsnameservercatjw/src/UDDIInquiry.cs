/*
 * Runs a dialog that queries a UDDI registry and shows interfaces and implementations in two
 * tables, each backed by a key model that onCreate installs. Values are kept in the session under
 * keys scoped to this dialog's path. After each query or unpublish, the combo box list and
 * feedback label are rebuilt from the hashtables cached there. Choosing a combo entry sets the
 * implementations model's filter. Clicking the unpublish column of either table removes that entry
 * through the publish proxy, then refreshes the affected model. The other callbacks cast and use
 * the key models without null checks, so onCreate must run first.
 */
using System;
using com.ms.vjsharp.cor;
using com.ms.vjsharp.lang;
using com.quavanex.catjdialog;
using com.quavanex.catjsystem;

namespace com.quavanex.catjwsnameserver.catjwsuddiui
{
	public class UDDIInquiry : CATUserDialog
	{
		/// <summary>
		/// Stores data in the session under the dialog path joined to the key with '&amp;'. For
		/// example, path "/a/b" and key "X" give "/a/b&amp;X", so dialogs at different paths keep
		/// separate entries.
		/// </summary>
		public virtual void cacheData(string key, object data)
		{
			CATSession session = getSession();
			session.setProperty((getPath() + '&' + key), data);
		}

		/// <summary>
		/// Reads back what cacheData stored, using the same path-plus-'&amp;' key. It returns
		/// whatever the session holds for that key.
		/// </summary>
		public virtual object restoreFromCache(string key)
		{
			CATSession session = getSession();
			return session.getProperty((getPath() + '&' + key));
		}

		/// <summary>
		/// Environment URLs take precedence, and the message catalog text is used only when a URL
		/// is unset. If the catalog is also absent, the label gets an empty string. The feedback
		/// label is reset to a single space.
		/// </summary>
		public virtual void updateLabels()
		{
			com.quavanex.catjsystem.catjsyenv.CATEnvironment env = UDDI.getEnvironment();
			string strPublishUrl = (env == null) ? null : env.getValue("CATUDDIPublishURL", null);
			string strInquiryUrl = (env == null) ? null : env.getValue("CATUDDIInquiryURL", null);
			CATMessageCatalog msgCatalog = UDDI.getMessageCatalog();
			if (strPublishUrl == null)
			{
				strPublishUrl = (msgCatalog == null) ? "" : msgCatalog.get("UDDIInquiry", "FrameUddiInfo.LabelUddiPublishUrlValue.Title");
			}
			if (strInquiryUrl == null)
			{
				strInquiryUrl = (msgCatalog == null) ? "" : msgCatalog.get("UDDIInquiry", "FrameUddiInfo.LabelUddiInquiryUrlValue.Title");
			}
			_labelUddiPublishUrlValue.setTitle(strPublishUrl);
			_labelUddiInquiryUrlValue.setTitle(strInquiryUrl);
			_labelFeedback.setTitle(" ");
		}

		/// <summary>
		/// Builds text such as "&lt;catalog text&gt;120 ms / Interfaces(3), Implementations(5)".
		/// The duration part appears only when the catalog exists and the summed duration is
		/// non-zero. The counts appear only when both cached hashtables exist. The " / " separator
		/// is added only if the duration part was written.
		/// </summary>
		private void updateFeedbackLabel()
		{
			java.lang.StringBuffer feedback = new java.lang.StringBuffer();
			InterfaceModel itfModel = (InterfaceModel)_tableInterfaces.getKeyModel();
			ServiceModel svcModel = (ServiceModel)_tableImplementations.getKeyModel();
			long queryDuration = 0L;
			// A duration of -1 is skipped rather than added. For example, interface 120 and
			// service -1 give 120.
			if (itfModel.getQueryDuration() != -1L)
			{
				queryDuration += itfModel.getQueryDuration();
			}
			if (svcModel.getQueryDuration() != -1L)
			{
				queryDuration += svcModel.getQueryDuration();
			}

			CATMessageCatalog msgCatalog = UDDI.getMessageCatalog();
			if (msgCatalog != null && queryDuration != 0L)
			{
				feedback.append(msgCatalog.get("UDDIInquiry", "LabelFeedback.Title.QueryDuration"));
				feedback.append(queryDuration + " ms");
			}
			java.util.Hashtable interfaces = (java.util.Hashtable)restoreFromCache("PortTypeTModels");
			java.util.Hashtable services = (java.util.Hashtable)restoreFromCache("BusinessServices");
			if (interfaces != null && services != null)
			{
				if (feedback.length() > 0)
					feedback.append(" / ");
				feedback.append("Interfaces(" + interfaces.size() + "), ");
				feedback.append("Implementations(" + services.size() + ")");
			}
			_labelFeedback.setTitle(feedback.ToString());
			com.quavanex.catjwsinfra.TraceUtils.traceInfo(com.quavanex.catjwsinfra.uddi.Utils.getTrace(), "Feedback: " + feedback);
		}

		/// <summary>
		/// Slot 0 holds the catalog's DefaultFilter entry, and the cached interface names follow
		/// from slot 1. If the catalog has no DefaultFilter, slot 0 stays null. With no cached
		/// names, the list has only slot 0.
		/// </summary>
		private void updateInterfaceList()
		{
			java.util.Hashtable interfaces = (java.util.Hashtable)restoreFromCache("PortTypeTModelNames");
			CATMessageCatalog msgCatalog = UDDI.getMessageCatalog();
			int size = (interfaces == null) ? 1 : interfaces.size() + 1;
			String[] itemList = new String[size];
			if (msgCatalog != null && msgCatalog.get("UDDIInquiry", "DefaultFilter") != null)
			{
				itemList[0] = msgCatalog.get("UDDIInquiry", "DefaultFilter");
			}
			if (interfaces != null)
			{
				int count = 1;
				java.util.Enumeration values = interfaces.elements();
				while (values.hasMoreElements())
				{
					String value = (String)values.nextElement();
					itemList[count++] = value;
				}
			}
			// The previous selection index is reapplied after the list is replaced, so the combo
			// keeps the same position rather than the same text.
			int selectionIndex = _comboBoxInterfaces.getSelectionIndex();
			_comboBoxInterfaces.setItemList(itemList);
			_comboBoxInterfaces.setSelection(selectionIndex);
		}

		public const string CACHED_DATA_KEY_IMPLEMENTATIONS_COUNT = "BusinessServicesCount";

		public CATLabel _labelPageInfo;
		public CATLabel _labelUddiPublishUrl;
		public CATLabel _labelUddiPublishUrlValue;
		public CATLabel _labelUddiInquiryUrl;
		public CATLabel _labelUddiInquiryUrlValue;
		public CATTable _tableInterfaces;
		public CATWebPartFrame _webPartFrameImplementations;
		public CATTable _tableImplementations;
		public CATComboBox _comboBoxInterfaces;
		public CATLabel _labelFeedback;

		public UDDIInquiry()
		{
		}

		public UDDIInquiry(CATDialog iParent, string iName) : base(iParent, iName, "UDDIInquiry")
		{
		}

		// Callbacks ************************************************************

		public virtual void onCreate(CATDialog iDialog, CATNotification iNotification, object iData)
		{
			// Models are created only when the tables have none yet, so re-running onCreate keeps
			// existing models and their state.
			InterfaceModel itfModel = (InterfaceModel)_tableInterfaces.getKeyModel();
			if (itfModel == null)
			{
				itfModel = new InterfaceModel(this);
				_tableInterfaces.setKeyModel(itfModel);
			}
			ServiceModel svcModel = (ServiceModel)_tableImplementations.getKeyModel();
			if (svcModel == null)
			{
				svcModel = new ServiceModel(this);
				_tableImplementations.setKeyModel(svcModel);
			}
			updateLabels();
		}

		/// <summary>
		/// Both models are refreshed before the combo list and feedback are rebuilt, so these
		/// reflect the state after both refreshes.
		/// </summary>
		public virtual void onButtonQueryActivated(CATDialog iDialog, CATNotification iNotification, object iData)
		{
			UDDIInquiry dlg = this;

			InterfaceModel itfModel = (InterfaceModel)dlg._tableInterfaces.getKeyModel();
			itfModel.refreshContent();

			ServiceModel svcModel = (ServiceModel)dlg._tableImplementations.getKeyModel();
			svcModel.refreshContent();

			dlg.updateInterfaceList();
			dlg.updateFeedbackLabel();
		}

		public virtual void onComboActivated(CATDialog iDialog, CATNotification iNotification, object iData)
		{
			UDDIInquiry dlg = this;

			var combo = (CATComboBox)iDialog;
			String filter = combo.getSelection();
			com.quavanex.catjwsinfra.TraceUtils.traceInfo(com.quavanex.catjwsinfra.uddi.Utils.getTrace(), "Selected interface name: " + filter);

			ServiceModel svcModel = (ServiceModel)dlg._tableImplementations.getKeyModel();

			CATMessageCatalog msgCatalog = UDDI.getMessageCatalog();
			// Selecting the DefaultFilter entry clears the filter by passing null. Any other
			// selection, including null, is passed as it is.
			if (filter != null && msgCatalog != null && StringImpl.equals(filter, msgCatalog.get("UDDIInquiry", "DefaultFilter")))
			{
				svcModel.setFilter(null);
			}
			else
			{
				svcModel.setFilter(filter);
			}
			svcModel.refreshContent();

			dlg.updateFeedbackLabel();
		}

		public virtual void onTableInterfacesCellSelect(CATDialog iDialog, CATNotification iNotification, object iData)
		{
			UDDIInquiry dlg = this;
			CATCellSelection selection = ((CATTable)iDialog).getSelection();

			//Unpublish
			if (selection != null && selection._key != null && selection._column == 2)
			{
				// Only a click in column 2 with a non-null key unpublishes an interface. Errors
				// are traced, and the table selection is still cleared afterwards.
				try
				{
					UDDI.getConnection().getPublishProxy().unpublishInterface(selection._key);
					InterfaceModel itfModel = (InterfaceModel)dlg._tableInterfaces.getKeyModel();
					itfModel.refreshContent();
					dlg.updateFeedbackLabel();
				}
                 catch(Exception e)
                {
                    java.lang.Throwable ex = ThrowableWrapper.wrapThrowable(e);
                    com.quavanex.catjwsinfra.TraceUtils.traceError(com.quavanex.catjwsinfra.uddi.Utils.getTrace(), "UDDI query failed");
                    com.quavanex.catjwsinfra.TraceUtils.traceException(com.quavanex.catjwsinfra.uddi.Utils.getTrace(), ex);
                }
			}

			((CATTable)iDialog).setSelectedKeys(null);
			((CATTable)iDialog).setSelection(null);
		}

		public virtual void onTableImplementationsCellSelect(CATDialog iDialog, CATNotification iNotification, object iData)
		{
			UDDIInquiry dlg = this;
			CATCellSelection selection = ((CATTable)iDialog).getSelection();

			//Unpublish
			if (selection != null && selection._key != null && selection._column == 3)
			{
				// In the implementations table, column 3 triggers the unpublish. After a success,
				// the services are refreshed and the interface list and feedback are rebuilt.
				try
				{
					UDDI.getConnection().getPublishProxy().unpublishService(selection._key);
					ServiceModel svcModel = (ServiceModel)dlg._tableImplementations.getKeyModel();
					svcModel.refreshContent();
					dlg.updateInterfaceList();
					dlg.updateFeedbackLabel();
				}
                 catch(Exception e)
                {
                    java.lang.Throwable ex = ThrowableWrapper.wrapThrowable(e);
                    com.quavanex.catjwsinfra.TraceUtils.traceError(com.quavanex.catjwsinfra.uddi.Utils.getTrace(), "UDDI query failed");
                    com.quavanex.catjwsinfra.TraceUtils.traceException(com.quavanex.catjwsinfra.uddi.Utils.getTrace(), ex);
                }
			}

			((CATTable)iDialog).setSelectedKeys(null);
			((CATTable)iDialog).setSelection(null);
		}
	}
}
