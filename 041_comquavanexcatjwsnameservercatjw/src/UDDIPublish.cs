/*
 * Drives a dialog that shows the configured UDDI publish and inquiry URLs and publishes or
 * unpublishes everything through the shared connection's publish proxy. onCreate fills the URL
 * labels. Each action times its proxy call in milliseconds and reports the result, or a failure
 * text, in the feedback label, while tracing the details.
 */
using System;
using com.ms.vjsharp.cor;
using com.ms.vjsharp.lang;
using com.quavanex.catjdialog;
using com.quavanex.catjwsinfra;
using com.quavanex.catjwsinfra.uddi;
using com.quavanex.catjsystem;
using com.quavanex.catjsystem.catjsyenv;

namespace com.quavanex.catjwsnameserver.catjwsuddiui
{
	public class UDDIPublish : CATUserDialog
	{
		/// <summary>
		/// Environment values win over catalog defaults, and the result is "" when neither exists.
		/// The feedback label is blanked to a single space.
		/// </summary>
		public virtual void updateLabels()
		{
			com.quavanex.catjsystem.catjsyenv.CATEnvironment env = UDDI.getEnvironment();
			string strPublishUrl = (env == null) ? null : env.getValue("CATUDDIPublishURL", null);
			string strInquiryUrl = (env == null) ? null : env.getValue("CATUDDIInquiryURL", null);
			CATMessageCatalog msgCatalog = UDDI.getMessageCatalog();
			if (strPublishUrl == null)
			{
				strPublishUrl = (msgCatalog == null) ? "" : msgCatalog.get("UDDIPublish", "FrameUddiInfo.LabelUddiPublishUrlValue.Title");
			}
			if (strInquiryUrl == null)
			{
				strInquiryUrl = (msgCatalog == null) ? "" : msgCatalog.get("UDDIPublish", "FrameUddiInfo.LabelUddiInquiryUrlValue.Title");
			}
			_labelUddiPublishUrlValue.setTitle(strPublishUrl);
			_labelUddiInquiryUrlValue.setTitle(strInquiryUrl);
			_labelFeedback.setTitle(" ");

		}

		public CATLabel _labelUddiPublishUrlValue;
		public CATLabel _labelUddiInquiryUrlValue;
		public CATCheckBox _checkBoxOverwriteData;
		public CATLabel _labelFeedback;

		public UDDIPublish()
		{
		}

		public UDDIPublish(CATDialog iParent, string iName) : base (iParent, iName, "UDDIPublish")
		{
		}

		// Callbacks ************************************************************

		public virtual void onCreate(CATDialog iDialog, CATNotification iNotification, object iData)
		{
			updateLabels();
		}

		public virtual void onPublishAll(CATDialog iDialog, CATNotification iNotification, object iData)
		{
			CATMessageCatalog msgCatalog = UDDI.getMessageCatalog();
			try
			{
				// The overwrite check box state is passed straight to publishAll.
				bool overrideData = _checkBoxOverwriteData.getState();
				// Wall-clock milliseconds are taken before and after the call. For example, 1000
				// and 1350 yield "<success text>350 ms".
				long before = java.util.Calendar.getInstance().getTime().getTime();
				UDDI.getConnection().getPublishProxy().publishAll(overrideData);
				long after = java.util.Calendar.getInstance().getTime().getTime();
				_labelFeedback.setTitle((msgCatalog != null) ? msgCatalog.get("UDDIPublish", "LabelFeedback.Title.PublishSuccess") + (after - before) + " ms": " ");
				TraceUtils.traceInfo(Utils.getTrace(), "UDDIPublish.onPublishAll(): Publish process duration: " + (after - before) + " ms");
			}
			catch(Exception ex)
			{
                java.lang.Throwable e = ThrowableWrapper.wrapThrowable(ex);
				// On any exception, the label shows the failure text, or a single space without a
				// catalog, and the wrapped throwable is traced.
				_labelFeedback.setTitle((msgCatalog != null) ? msgCatalog.get("UDDIPublish", "LabelFeedback.Title.PublishFailure") : " ");
				TraceUtils.traceError(Utils.getTrace(), "Publish failed");
				TraceUtils.traceException(Utils.getTrace(), e);
			}
		}

		public virtual void onUnpublishAll(CATDialog iDialog, CATNotification iNotification, object iData)
		{
			CATMessageCatalog msgCatalog = UDDI.getMessageCatalog();
			try
			{
				// Uses the same timing as onPublishAll, around unpublishAll.
				long before = java.util.Calendar.getInstance().getTime().getTime();
				UDDI.getConnection().getPublishProxy().unpublishAll();
				long after = java.util.Calendar.getInstance().getTime().getTime();
				_labelFeedback.setTitle((msgCatalog != null) ? msgCatalog.get("UDDIPublish", "LabelFeedback.Title.UnpublishSuccess") + (after - before) + " ms": " ");
				TraceUtils.traceInfo(Utils.getTrace(), "Unpublish process duration: " + (after - before) + " ms");
			}
			catch(Exception ex)
			{
                java.lang.Throwable e = ThrowableWrapper.wrapThrowable(ex);
				_labelFeedback.setTitle((msgCatalog != null) ? msgCatalog.get("UDDIPublish", "LabelFeedback.Title.UnpublishFailure") : " ");
				TraceUtils.traceError(Utils.getTrace(), "Unpublish failed");
				TraceUtils.traceException(Utils.getTrace(), e);
			}
		}
	}
}
