/*
 * Reaches an SSO client only through reflection, so a missing client leaves the handles null
 * instead of failing class setup. The static constructor resolves the client and credential types,
 * their getters and setters, and one shared client instance; the public methods invoke those
 * handles and convert between credential objects and strings. Credential values cross this
 * boundary as Base64 of UTF-8 text, so setAuthenticationCredential and getAuthenticationCredential
 * are inverses. Reflection failures inside the try blocks are not rethrown: they are traced when
 * general tracing is on, and the method returns null or does nothing.
 */
using System;
using com.quavanex.catjsystem.catjsymonitor;
using com.quavanex.catjsystem.catjsysso;
using java.lang;
using java.lang.reflect;
using java.io;

namespace com.quavanex.catjwsinfra.catjwsicppdispatcher
{
	public class SSOUtilities
	{
		/// <summary>
		/// Trace channel for every error path here; stack traces are formatted only when general
		/// tracing is on.
		/// </summary>
		private static CATIMonitor _monitor = global::com.quavanex.catjsystem.catjsymonitor.CATMonitorMgr.Get("SSOUtilities.WS");
		/// <summary>
		/// One client created at class load and shared by every static call; it stays null if any
		/// step before it fails.
		/// </summary>
		private static object _ssoClient;
		private static Method _getAllCredentialsForApplication;
		private static Method _getAuthenticationCredential;
		private static Method _setAuthenticationCredential;
		private static Method _getCredentialName;
		private static Method _getCredentialValue;
		private static Method _setCredentialName;
		private static Method _setCredentialValue;
		private static Method _getCredentialApplicationID;
		private static Class _credentialClass;

		/// <summary>
		/// Finds the SSO client (plmsecssojclient.SecuritySSOJClientImpl) and its credential class
		/// (plmsecssobase.SSOCredential) by name; without them every field stays null and the calls
		/// below do nothing.
		/// </summary>
		static SSOUtilities()
		{
			// Any failure, such as a missing class, a missing method or a failed instance
			// creation, is caught so class setup completes; fields assigned before the failure
			// keep their values, so setup can be partial.
			try
			{
				Class clientClass = Class.forName("com.quavanex.plmsecssojclient.SecuritySSOJClientImpl");
				_credentialClass = Class.forName("com.quavanex.plmsecssobase.SSOCredential");
				// The String class is the parameter type for the one-argument setters and the
				// two-argument lookup.
				Class stringClass = Class.FromType(typeof(string));
				_getCredentialName = _credentialClass.getMethod("getCredentialName", new Class[0]);
				_getCredentialValue = _credentialClass.getMethod("getCredentialValue", new Class[0]);
				_setCredentialName = _credentialClass.getMethod("setCredentialName", new Class[]{stringClass});
				_setCredentialValue = _credentialClass.getMethod("setCredentialValue", new Class[]{stringClass});
				_getCredentialApplicationID = _credentialClass.getMethod("getCredentialApplicationID", new Class[0]);
				_getAuthenticationCredential = clientClass.getMethod("getAuthenticationCredential", new Class[0]);
				_setAuthenticationCredential = clientClass.getMethod("setAuthenticationCredential", new Class[]{_credentialClass});
				_ssoClient = clientClass.newInstance();
				// Looked up last, so a non-null value means every earlier lookup and the client
				// instance succeeded; both getters use it as their readiness check.
				_getAllCredentialsForApplication = clientClass.getMethod("getAllCredentialsForApplication", new Class[]{stringClass, stringClass});
			}
			catch (System.Exception e)
			{
				if (_monitor.isTracing(CATIMonitor_Fields.M_kGeneralTrace))
				{
					StringWriter stringWriter = new StringWriter();
					global::com.ms.vjsharp.lang.ThrowableWrapper.wrapThrowable(e).printStackTrace(new PrintWriter(stringWriter));
					_monitor.traceText("SSOUtilities initialization error: " + stringWriter.getBuffer().ToString());
				}
			}
		}

		/// <summary>
		/// Returns the credential objects the client holds for an application and instance, in the
		/// array form that getValue and getInstanceName accept, or null when setup failed or the
		/// call threw.
		/// </summary>
		public static object[] getCredentialsForApplication(string application, string instance)
		{
			object[] credentials = null;
			if (SSOUtilities._getAllCredentialsForApplication != null)
			{
				try
				{
					credentials = (object[])SSOUtilities._getAllCredentialsForApplication.invoke(SSOUtilities._ssoClient, new object[2]
					{
						application,
						instance
					});
				}
				catch (System.Exception ex)
				{
					Throwable throwable = global::com.ms.vjsharp.lang.ThrowableWrapper.wrapThrowable(ex);
					if (SSOUtilities._monitor.isTracing(CATIMonitor_Fields.M_kGeneralTrace))
					{
						StringWriter stringWriter = new StringWriter();
						PrintWriter pw = new PrintWriter(stringWriter);
						throwable.printStackTrace(pw);
						SSOUtilities._monitor.traceText(new StringBuffer().append("SSOUtilities getCredentialsForApplication error: ").append(stringWriter.getBuffer().ToString()).ToString());
					}
				}
			}
			return credentials;
		}

		/// <summary>
		/// Reads the client's authentication credential and returns its value as Base64 of its
		/// UTF-8 bytes, e.g. "ab" becomes bytes 61 62 and then "YWI="; returns null if the value is
		/// null, setup failed or a call threw.
		/// </summary>
		public static string getAuthenticationCredential()
		{
			string encodedValue = null;
			if (SSOUtilities._getAllCredentialsForApplication != null)
			{
				try
				{
					object credential = SSOUtilities._getAuthenticationCredential.invoke(SSOUtilities._ssoClient, new object[0]);
					string value = (string)SSOUtilities._getCredentialValue.invoke(credential, new object[0]);
					if (value != null)
						encodedValue = CATBase64Utils.encode(global::com.ms.vjsharp.lang.StringImpl.getBytes(value, "UTF-8"));
				}
				catch (System.Exception ex)
				{
					Throwable throwable = global::com.ms.vjsharp.lang.ThrowableWrapper.wrapThrowable(ex);
					if (SSOUtilities._monitor.isTracing(CATIMonitor_Fields.M_kGeneralTrace))
					{
						StringWriter stringWriter = new StringWriter();
						PrintWriter pw = new PrintWriter(stringWriter);
						throwable.printStackTrace(pw);
						SSOUtilities._monitor.traceText(new StringBuffer().append("SSOUtilities getAuthenticationCredential error: ").append(stringWriter.getBuffer().ToString()).ToString());
					}
				}
			}
			return encodedValue;
		}

		/// <summary>
		/// Decodes rawValue from Base64, reads the bytes as UTF-8, puts the text in a new
		/// credential named "SSOCredential" and gives it to the client.
		/// </summary>
		public static void setAuthenticationCredential(string rawValue)
		{
			object credential;
			string value;

			// There is no readiness check here; if setup left a handle null, the resulting
			// exception lands in this catch and the call ends with only a trace.
			try
			{
				credential = SSOUtilities._credentialClass.newInstance();
				SSOUtilities._setCredentialName.invoke(credential, new object[1]
				{
					"SSOCredential"
				});
				value = global::com.ms.vjsharp.lang.StringImpl.createString(CATBase64Utils.decode(rawValue), "UTF-8");
				SSOUtilities._setCredentialValue.invoke(credential, new object[1]
				{
					value
				});
				// The value is written as *** so the trace does not carry the secret.
				if (SSOUtilities._monitor.isTracing(CATIMonitor_Fields.M_kGeneralTrace))
				  SSOUtilities._monitor.traceText(new StringBuffer().append("setAuthenticationCredential(SSOCredential, ").append("***").append(")").ToString());
				SSOUtilities._setAuthenticationCredential.invoke(SSOUtilities._ssoClient, new object[1]
				{
					credential
				});
			}
			catch (System.Exception ex)
			{
				Throwable throwable = global::com.ms.vjsharp.lang.ThrowableWrapper.wrapThrowable(ex);
				if (SSOUtilities._monitor.isTracing(CATIMonitor_Fields.M_kGeneralTrace))
				{
					StringWriter stringWriter = new StringWriter();
					PrintWriter pw = new PrintWriter(stringWriter);
					throwable.printStackTrace(pw);
					SSOUtilities._monitor.traceText(new StringBuffer().append("SSOUtilities getValue error: ").append(stringWriter.getBuffer().ToString()).ToString());
				}
			}
		}

		/// <summary>
		/// Scans credentials in order and returns the value of the first one whose name equals
		/// nameToGet, or null if none matches; for names ["user", "pwd"] and "pwd", index 0 fails
		/// and index 1's value is returned. credentials must not be null, since its Length is read
		/// outside the try.
		/// </summary>
		public static string getValue(object[] credentials, string nameToGet)
		{
			string value = null;
			for (int index = 0; index < credentials.Length && value == null; ++index)
			{
				try
				{
					// A credential whose name lookup throws or yields null lands in the catch, is
					// traced and skipped, so the scan goes on to the next one.
					if (((string)SSOUtilities._getCredentialName.invoke(credentials[index], new object[0])).Equals(nameToGet))
					{
						// The break ends the scan at the first matching name even when its value
						// is null, which the loop condition alone would not do.
						value = (string)SSOUtilities._getCredentialValue.invoke(credentials[index], new object[0]);
						break;
					}
				}
				catch (System.Exception ex)
				{
					Throwable throwable = global::com.ms.vjsharp.lang.ThrowableWrapper.wrapThrowable(ex);
					if (SSOUtilities._monitor.isTracing(CATIMonitor_Fields.M_kGeneralTrace))
					{
						StringWriter stringWriter = new StringWriter();
						PrintWriter pw = new PrintWriter(stringWriter);
						throwable.printStackTrace(pw);
						SSOUtilities._monitor.traceText(new StringBuffer().append("SSOUtilities getValue error: ").append(stringWriter.getBuffer().ToString()).ToString());
					}
				}
			}
			return value;
		}

		public static System.String getDefaultInstanceName()
		{
			return "default";
		}

		/// <summary>
		/// Returns the application ID all credentials agree on, or null if two differ or the array
		/// is empty; a credential whose lookup throws is skipped, and credentials must not be null.
		/// </summary>
		public static System.String getInstanceName(object[] credentials)
		{
			System.String applicationId = null;
			for (int index = 0; index < credentials.Length; ++index)
			{
				try
				{
					System.String credentialApplicationId = (System.String)SSOUtilities._getCredentialApplicationID.invoke(credentials[index], new object[0]);
					// Null or empty IDs are overwritten until a non-empty one arrives: ["", "A",
					// "A"] gives "A", while ["A", "B"] returns null at index 1, as does a later
					// null ID after "A".
					if (applicationId != null && applicationId.Length > 0)
					{
						if (!applicationId.Equals(credentialApplicationId))
							return null;
					}
					else
						applicationId = credentialApplicationId;
				}
				catch (System.Exception ex)
				{
					Throwable throwable = global::com.ms.vjsharp.lang.ThrowableWrapper.wrapThrowable(ex);
					if (SSOUtilities._monitor.isTracing(CATIMonitor_Fields.M_kGeneralTrace))
					{
						StringWriter stringWriter = new StringWriter();
						PrintWriter pw = new PrintWriter(stringWriter);
						throwable.printStackTrace(pw);
						SSOUtilities._monitor.traceText(new StringBuffer().append("SSOUtilities getCredentialsForApplication error: ").append(stringWriter.getBuffer().ToString()).ToString());
					}
				}
			}
			return applicationId;
		}

		public SSOUtilities()
		{
		}
	}
}
