/*
 * Edits the Service Directory connection settings in a dialog: the directory URI is kept as an
 * environment variable, and the remote, SSL store and proxy credentials are kept in two CATSetting
 * repositories. onCreate reads the stored values, decodes the four passwords with CATBase64Utils
 * and fills the text fields, showing missing values as empty text. onSave runs the reverse path:
 * it normalizes the URI, encodes the passwords, and writes the URI and both repositories. Only if
 * every write succeeded does it ask ServiceDirectoryController to update the service directory.
 * Both methods use the environment supplied by ServiceDirectoryController and end by setting the
 * feedback label.
 */
using com.quavanex.catjsystem;
using com.quavanex.catjsystem.catjsyenv;
using com.quavanex.catjsystem.catjsysetting;
using com.quavanex.catjsystem.catjsysso;
using com.quavanex.catjdialog;
using com.quavanex.catjwsinfra;
// using com.quavanex.catjwsinfra.utility; (no file holds this namespace and nothing of it is used)
namespace com.quavanex.catjwsnameserver.catjwsservicedirectoryui
{

    /// <summary>
	/// Dialog for ServiceDirectory settings
	/// </summary>
	public class ServiceDirectorySettings : CATUserDialog
	{

		public ServiceDirectorySettings()
		{
		}

		/// <summary>
		/// This value has two roles: it is passed to the base dialog together with the name, and it
		/// is the catalog section from which onSave reads the success and failure feedback titles.
		/// </summary>
		public const System.String CATALOG_NAME = "ServiceDirectorySettings";

		/// <summary>
		/// Creates a new ServiceDirectorySettings dialog
		/// </summary>
		/// <param name="iParent">CATDialog parent.</param>
		/// <param name="iName">Name of the dialog box</param>        
		public ServiceDirectorySettings(CATDialog iParent, System.String iName):base(iParent, iName, CATALOG_NAME)
		{
		}
		
		/// <summary>
		/// When no environment is available, the fields keep whatever text they already held and
		/// only the feedback label is reset.
		/// </summary>
		public virtual void  onCreate(CATDialog iDialog, CATNotification iNotification, System.Object iData)
		{
			CATEnvironment environment = ServiceDirectoryController.getEnvironment();
			if (environment != null)
			{
				System.String serverUri = null;
				System.String remoteUsername = null;
				System.String remotePassword = null;
				System.String trustStorePassword = null;
				System.String keyStorePassword = null;
				System.String proxyUsername = null;
				System.String proxyPassword = null;
				
				//------------------------
				// read all settings
				//------------------------
				serverUri = environment.getValue("CATJWSServiceDirectory", null);
				// One try covers all six reads, so if a read throws, the values read before it are
				// kept and the rest stay null, which later shows as empty fields.
				try
				{
					CATSetting setting = new CATSetting(environment, true);
					remoteUsername = setting.getString("ServiceDirectoryRemoteSettings", "ServiceDirectoryRemoteUsr", null);
					remotePassword = setting.getString("ServiceDirectoryRemoteSettings", "ServiceDirectoryRemotePwd", null);
					trustStorePassword = setting.getString("ServiceDirectoryRemoteSettings", "ServiceDirectorySSLTrustStorePwd", null);
					keyStorePassword = setting.getString("ServiceDirectoryRemoteSettings", "ServiceDirectorySSLKeyStorePwd", null);
					proxyUsername = setting.getString("ProxyConfig", "ServiceDirectoryProxyUsr", null);
					proxyPassword = setting.getString("ProxyConfig", "ServiceDirectoryProxyPwd", null);
				}
				catch (CATSettingException ex)
				{
					TraceUtils.traceError(ServiceDirectoryController.SERVICE_DIRECTORY_TRACE, "Unable to read Service Directory remote server settings");
					TraceUtils.traceException(ServiceDirectoryController.SERVICE_DIRECTORY_TRACE, ex);
				}
				// Only stored values are decoded; a null means the setting was absent, so it stays
				// null and the matching field below is cleared.
				remotePassword = (remotePassword == null) ? null : com.ms.vjsharp.lang.StringImpl.createString(CATBase64Utils.decode(remotePassword));// decode password
				trustStorePassword = (trustStorePassword == null) ? null : com.ms.vjsharp.lang.StringImpl.createString(CATBase64Utils.decode(trustStorePassword));// decode password
				keyStorePassword = (keyStorePassword == null) ? null : com.ms.vjsharp.lang.StringImpl.createString(CATBase64Utils.decode(keyStorePassword));// decode password
				proxyPassword = (proxyPassword == null) ? null : com.ms.vjsharp.lang.StringImpl.createString(CATBase64Utils.decode(proxyPassword));// decode password
				
				//------------------------
				// update UI fields
				//------------------------
				_textFieldPublishUri.setText((serverUri == null)?"":serverUri);
				// Every field is set, even to empty text, so values from an earlier opening of the
				// dialog never linger.
				_textFieldRemoteUsername.setText((remoteUsername == null)?"":remoteUsername);
				_textFieldRemotePassword.setText((remotePassword == null)?"":remotePassword);
				_textFieldTrustStorePassword.setText((trustStorePassword == null)?"":trustStorePassword);
				_textFieldKeyStorePassword.setText((keyStorePassword == null)?"":keyStorePassword);
				_textFieldProxyUsername.setText((proxyUsername == null)?"":proxyUsername);
				_textFieldProxyPassword.setText((proxyPassword == null)?"":proxyPassword);
			}
			
			//------------------------
			// reset feedback label
			//------------------------
			_labelFeedback.setTitle(" ");
		}
		
		
		public virtual void  onSave(CATDialog iDialog, CATNotification iNotification, System.Object iData)
		{
		    // Starts true and is cleared by either failed write; if the environment is null,
		    // nothing is written and the success message is still shown.
		    bool saveSuccess = true;
			CATEnvironment environment = ServiceDirectoryController.getEnvironment();
			if (environment != null)
			{
				System.String serverUri = _textFieldPublishUri.getText();
				// The trimmed text is normalized by InternalServiceManager and written back, so
				// the field shows the form that is actually stored.
				serverUri = InternalServiceManager.getServiceDirectoryUri(serverUri.Trim());
				_textFieldPublishUri.setText(serverUri);
				
				System.String remoteUsername = _textFieldRemoteUsername.getText();
				System.String remotePassword = _textFieldRemotePassword.getText();
				System.String trustStorePassword = _textFieldTrustStorePassword.getText();
				System.String keyStorePassword = _textFieldKeyStorePassword.getText();
				System.String proxyUsername = _textFieldProxyUsername.getText();
				System.String proxyPassword = _textFieldProxyPassword.getText();
				
				// Passwords are encoded here, mirroring the decoding in onCreate, so stored values
				// round-trip between the two methods.
				remotePassword = (remotePassword == null) ? null : CATBase64Utils.encode(com.ms.vjsharp.lang.StringImpl.getBytes(remotePassword));// encode password
				trustStorePassword = (trustStorePassword == null) ? null : CATBase64Utils.encode(com.ms.vjsharp.lang.StringImpl.getBytes(trustStorePassword));// encode password
				keyStorePassword = (keyStorePassword == null) ? null : CATBase64Utils.encode(com.ms.vjsharp.lang.StringImpl.getBytes(keyStorePassword));// encode password
				proxyPassword = (proxyPassword == null) ? null : CATBase64Utils.encode(com.ms.vjsharp.lang.StringImpl.getBytes(proxyPassword));// encode password
				
				// The URI and the credential repositories are saved in separate try blocks, so a
				// failure writing the URI does not stop the credentials from being written.
				try
				{
					TraceUtils.traceInfo(ServiceDirectoryController.SERVICE_DIRECTORY_TRACE, "Saving Service Directory URI setting");
					//---------------------------
					// save ServiceDirectory URI
					//---------------------------
					if (serverUri.Trim().Length == 0)
						environment.delVariable("CATJWSServiceDirectory");
					else
						environment.setValue("CATJWSServiceDirectory", serverUri);
					// An empty or blank URI deletes the variable instead of storing an empty
					// value, and either change is persisted by this save call.
					environment.save();
				}
				catch (CATEnvException ex)
				{
					TraceUtils.traceError(ServiceDirectoryController.SERVICE_DIRECTORY_TRACE, "Unable to save Service Directory URI setting");
					TraceUtils.traceException(ServiceDirectoryController.SERVICE_DIRECTORY_TRACE, ex);
					saveSuccess = false;
				}
				try
				{
					TraceUtils.traceInfo(ServiceDirectoryController.SERVICE_DIRECTORY_TRACE, "Saving Service Directory remote server settings");
					//---------------------------
					// save authentication
					//---------------------------
					CATSetting setting = new CATSetting(environment, true);
					setting.setString("ServiceDirectoryRemoteSettings", "ServiceDirectoryRemoteUsr", remoteUsername, 0);
					setting.setString("ServiceDirectoryRemoteSettings", "ServiceDirectoryRemotePwd", remotePassword, 0);
					setting.setString("ServiceDirectoryRemoteSettings", "ServiceDirectorySSLTrustStorePwd", trustStorePassword, 0);
					setting.setString("ServiceDirectoryRemoteSettings", "ServiceDirectorySSLKeyStorePwd", keyStorePassword, 0);
					// Each repository is saved after its own values are set; if this save throws,
					// the proxy values below are never set or saved.
					setting.saveRepo("ServiceDirectoryRemoteSettings");
					//---------------------------
					// save proxy authentication
					//---------------------------
					setting.setString("ProxyConfig", "ServiceDirectoryProxyUsr", proxyUsername, 0);
					setting.setString("ProxyConfig", "ServiceDirectoryProxyPwd", proxyPassword, 0);
					setting.saveRepo("ProxyConfig");
				}
				catch (CATSettingException ex)
				{
					TraceUtils.traceError(ServiceDirectoryController.SERVICE_DIRECTORY_TRACE, "Unable to Service Directory remote server settings in current CATSetting repository");
					TraceUtils.traceException(ServiceDirectoryController.SERVICE_DIRECTORY_TRACE, ex);
					// updateServiceDirectory runs only when both blocks succeed, so a partial save
					// does not trigger an update.
					saveSuccess = false;
				}
			    //---------------------------
			    // update qualifier with new name service address
                //--------------------------- 
			    if (saveSuccess)
                    ServiceDirectoryController.updateServiceDirectory();
			}			
            // The message catalog may be null, in which case the label falls back to a single
            // space and the outcome is not shown as text.
            CATMessageCatalog  catalog = ServiceDirectoryController.getMessageCatalog();
			if (saveSuccess)
			    _labelFeedback.setTitle((catalog == null)?" ":catalog.get(CATALOG_NAME, "LabelFeedback.Title.SaveSuccess"));
			else
			    _labelFeedback.setTitle((catalog == null)?" ":catalog.get(CATALOG_NAME, "LabelFeedback.Title.SaveFailure"));
		}
		
		// components
        public CATTextField _textFieldPublishUri;
		public CATTextField _textFieldRemoteUsername;
		/// <summary>
		/// Holds the decoded password as plain text; onSave encodes it again before storing.
		/// </summary>
		public CATTextField _textFieldRemotePassword;
		public CATTextField _textFieldTrustStorePassword;
		public CATTextField _textFieldKeyStorePassword;
		public CATTextField _textFieldProxyUsername;
		public CATTextField _textFieldProxyPassword;

        /// <summary>
        /// Reset to a single space by onCreate, then set to the catalog's save success or failure
        /// title by onSave.
        /// </summary>
        public CATLabel _labelFeedback;
	}
}
