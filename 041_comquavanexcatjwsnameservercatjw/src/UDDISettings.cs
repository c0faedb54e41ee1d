/*
 * Loads and saves UDDI registry settings. The publish and inquiry URLs live in the environment.
 * Publisher, proxy and remote credentials live in a CATSetting repository, with passwords passed
 * through CATBase64Utils. onCreate fills the text fields from both stores. onSave writes both
 * stores independently, then updates the live connection only when both writes succeeded.
 */
using System;
using com.ms.vjsharp.cor;
using com.ms.vjsharp.lang;
using com.quavanex.catjdialog;
using com.quavanex.catjwsinfra;
using com.quavanex.catjwsinfra.uddi;
using com.quavanex.catjsystem;
using com.quavanex.catjsystem.catjsyenv;
using com.quavanex.catjsystem.catjsysetting;
using com.quavanex.catjsystem.catjsysso;

namespace com.quavanex.catjwsnameserver.catjwsuddiui
{
	public class UDDISettings : CATUserDialog
	{
		public CATTextField _textFieldPublishUrl;
		public CATTextField _textFieldInquiryUrl;
		public CATTextField _textFieldPublisherUsername;
		public CATTextField _textFieldPublisherPassword;
		public CATTextField _textFieldProxyUsername;
		public CATTextField _textFieldProxyPassword;
		public CATTextField _textFieldRemoteUsername;
		public CATTextField _textFieldRemotePassword;
		public CATLabel _labelFeedback;

		public UDDISettings()
		{
		}

		public UDDISettings(CATDialog iParent, string iName) : base (iParent, iName, "UDDISettings")
		{
		}

		// Callbacks ************************************************************

		public virtual void onCreate(CATDialog iDialog, CATNotification iNotification, object iData)
		{
			
			com.quavanex.catjsystem.catjsyenv.CATEnvironment env = UDDI.getEnvironment();
			// Without an environment, the fields are left untouched and only the feedback label is
			// reset.
			if(env != null)
			{
				String publish = null;
				String inquiry = null;
				String publisherUsr = null;
				String publisherPwd = null;
				String proxyUsername = null;
				String proxyPassword = null;
				String testerUsr = null;
				String testerPwd = null;
		
				publish = env.getValue("CATUDDIPublishURL", null);
				inquiry = env.getValue("CATUDDIInquiryURL", null);
				// If reading settings throws, values read before the failure are kept and the rest
				// stay null.
				try
				{
					CATSetting settings = new CATSetting(env, true);
					
					publisherUsr = settings.getString("UDDIRegistry", "CATUDDIPublisherUsr", null);
					publisherPwd = settings.getString("UDDIRegistry", "CATUDDIPublisherPwd", null);
					proxyUsername = settings.getString("ProxyConfig", "ProxyUsername", null);
					proxyPassword = settings.getString("ProxyConfig", "ProxyPassword", null);
					testerUsr = settings.getString("UDDIRegistry", "CATUDDIRemoteUsr", null);
					testerPwd = settings.getString("UDDIRegistry", "CATUDDIRemotePwd", null);
					
				}
				catch(CATSettingException e) 
				{
					TraceUtils.traceError(Utils.getTrace(), "Unable to read UDDI registry credential settings");
					TraceUtils.traceException(Utils.getTrace(), e);
				}
				// Stored passwords are decoded with CATBase64Utils.decode before display. A null
				// value stays null and later shows as "".
				publisherPwd = (publisherPwd == null) ? null : StringImpl.createString(CATBase64Utils.decode(publisherPwd));
				proxyPassword = (proxyPassword == null) ? null : StringImpl.createString(CATBase64Utils.decode(proxyPassword));
				testerPwd = (testerPwd == null) ? null : StringImpl.createString(CATBase64Utils.decode(testerPwd));
				
				_textFieldPublishUrl.setText((publish == null) ? "" : publish);
				_textFieldInquiryUrl.setText((inquiry == null) ? "" : inquiry);
				_textFieldPublisherUsername.setText((publisherUsr == null) ? "" : publisherUsr);
				_textFieldPublisherPassword.setText((publisherPwd == null) ? "" : publisherPwd);
				_textFieldProxyUsername.setText((proxyUsername == null) ? "" : proxyUsername);
				_textFieldProxyPassword.setText((proxyPassword == null) ? "" : proxyPassword);
				
				_textFieldRemoteUsername.setText((testerUsr == null) ? "" : testerUsr);
				_textFieldRemotePassword.setText((testerPwd == null) ? "" : testerPwd);
				
			}
			
			_labelFeedback.setTitle(" ");
		}

		public virtual void onSave(CATDialog iDialog, CATNotification iNotification, object iData)
		{
			// bgResult turns false if either store fails to save. It decides both the connection
			// update and the feedback text.
			bool bgResult = true;
			com.quavanex.catjsystem.catjsyenv.CATEnvironment env = UDDI.getEnvironment();
			if(env != null)
			{
				String publish = _textFieldPublishUrl.getText();
				String inquiry = _textFieldInquiryUrl.getText();
				String publisherUsr = _textFieldPublisherUsername.getText();
				String publisherPwd = _textFieldPublisherPassword.getText();
				String proxyUsername = _textFieldProxyUsername.getText();
				String proxyPassword = _textFieldProxyPassword.getText();
				String remoteUsr = _textFieldRemoteUsername.getText();
				String remotePwd = _textFieldRemotePassword.getText();
				
				// Only the publisher username and password map an empty field to null. The proxy
				// and remote values are stored as entered, with their passwords encoded even when
				// empty.
				publisherUsr = StringImpl.equals("", publisherUsr) ? null : publisherUsr;
				
				publisherPwd = StringImpl.equals("", publisherPwd) ? null : publisherPwd;
				
				// Passwords are encoded with CATBase64Utils.encode before saving. publisherPwd
				// keeps this encoded form for the connection update below.
				publisherPwd = (publisherPwd == null) ? null : CATBase64Utils.encode(StringImpl.getBytes(publisherPwd));
				proxyPassword = (proxyPassword == null) ? null : CATBase64Utils.encode(StringImpl.getBytes(proxyPassword));
				remotePwd = (remotePwd == null) ? null : CATBase64Utils.encode(StringImpl.getBytes(remotePwd));
				try
				{
					TraceUtils.traceInfo(Utils.getTrace(), "Saving UDDI inquiry URL and publish URL settings");
					
					env.setValue("CATUDDIPublishURL", publish);
					env.setValue("CATUDDIInquiryURL", inquiry);
					env.save();
				}
				catch(CATEnvException e)
				{
					TraceUtils.traceError(Utils.getTrace(), "Unable to save UDDI inquiry URL and publish URL settings");
					TraceUtils.traceException(Utils.getTrace(), e);
					bgResult = false;
				}
				// This block runs even if the environment save failed. If the UDDIRegistry
				// repository save throws, the ProxyConfig values are not written.
				try
				{
					Utils.getTrace().println("INFO Saving UDDI registry credential settings");
					
					CATSetting setting = new CATSetting(env, true);
					setting.setString("UDDIRegistry", "CATUDDIPublisherUsr", publisherUsr, 0);
					setting.setString("UDDIRegistry", "CATUDDIPublisherPwd", publisherPwd, 0);
					setting.setString("UDDIRegistry", "CATUDDIRemoteUsr", remoteUsr, 0);
					setting.setString("UDDIRegistry", "CATUDDIRemotePwd", remotePwd, 0);
                    setting.saveRepo("UDDIRegistry");
					
					setting.setString("ProxyConfig", "ProxyUsername", proxyUsername, 0);
					setting.setString("ProxyConfig", "ProxyPassword", proxyPassword, 0);
                    setting.saveRepo("ProxyConfig");
				}
				catch(CATSettingException e)
				{
					TraceUtils.traceError(Utils.getTrace(), "Unable to save UDDI registry credential settings in current CATSetting repository");
					TraceUtils.traceException(Utils.getTrace(), e);
					bgResult = false;
				}

				// The connection is updated only when both saves succeeded. A failure here is only
				// traced and does not change bgResult, so the success text still shows.
				if(bgResult)
				{
					try
					{
						Connection connection = UDDI.getConnection();
						connection.setInquiryUrl(inquiry);
						connection.setPublishUrl(publish);
						connection.setPublisherUsr(publisherUsr);
						connection.setPublisherPwd(publisherPwd);
					}
					catch(Exception ex)
					{
						java.lang.Throwable e = ThrowableWrapper.wrapThrowable(ex);
						TraceUtils.traceError(Utils.getTrace(), "Unable to update connection settings");
						TraceUtils.traceException(Utils.getTrace(), e);
					}
				}
			}
			// With no environment, bgResult stays true, so the success text is shown. Without a
			// catalog, the label is set to a single space.
			CATMessageCatalog msgCatalog = UDDI.getMessageCatalog();
			if(bgResult)
				_labelFeedback.setTitle((msgCatalog != null) ? msgCatalog.get("UDDISettings", "LabelFeedback.Title.SaveSuccess") : " ");
			else
				_labelFeedback.setTitle((msgCatalog != null) ? msgCatalog.get("UDDISettings", "LabelFeedback.Title.SaveFailure") : " ");
		}
	}
}
