/*
 * Manages one client session with a UDDI registry: a proxy from UddiFactory, the inquiry and
 * publish URLs, publisher credentials and a cached authentication token. The session-based
 * constructor reads the URLs from the environment and the credentials from settings, builds the
 * Inquiry and Publish helpers around this connection, and then checks that the registry answers.
 * The explicit constructor skips that check. The URL setters push changes to the proxy and drop
 * the cached token, and getAuthInfo fetches a new token on demand from the stored credentials.
 */
using System;
using com.ms.vjsharp.cor;
using com.ms.vjsharp.lang;
using com.quavanex.catjsystem;
using com.quavanex.catjsystem.catjsyenv;
using com.quavanex.catjsystem.catjsysetting;
using com.quavanex.catjsystem.catjsysso;
using com.quavanex.uddiitf;


namespace com.quavanex.catjwsinfra.uddi
{
	public sealed class Connection
	{
		[JavaThrownExceptionsAttribute("1;com/quavanex/catjwsinfra/uddi/UDDIConnectionException;")]
		public Connection(CATSession session)
		{
			if (session == null)
				throw new UDDIConnectionException("CATSession is null");

			CATEnvironment env = session.getEnv();
			if (env == null)
				throw new UDDIConnectionException("CATEnvironment is null");

			// The proxy must exist before the URL setters run, because they call it.
			_factory = UddiFactory.getInstance();
			_proxy = _factory.createProxy();

			// Both URLs are required here and are checked before either is applied, so a missing
			// publish URL fails before the proxy is touched.
			String inquiryUrl = env.getValue( "CATUDDIInquiryURL", null );
			String publishUrl = env.getValue( "CATUDDIPublishURL", null );
			if (inquiryUrl == null)
				throw new UDDIConnectionException("UDDI inquiry URL is null");
			if (publishUrl == null)
				throw new UDDIConnectionException("UDDI publish URL is null");
			setInquiryUrl(inquiryUrl);
			setPublishUrl(publishUrl);

			try
			{
				CATSetting sett = new CATSetting(env, true);
				String username = sett.getString("UDDIRegistry", "CATUDDIPublisherUsr", null);
				String password = sett.getString("UDDIRegistry", "CATUDDIPublisherPwd", null);
				// The stored password is Base64-encoded and is decoded to a string before use; a
				// missing password stays null.
				if (password != null)
					password = StringImpl.createString(CATBase64Utils.decode(password));
				setPublisherUsr(username);
				setPublisherPwd(password);
			}
			catch (CATSettingException ex)
			{
				TraceUtils.traceException(Utils.getTrace(), ex);
				// The settings cause is traced but not attached to the thrown exception.
				throw new UDDIConnectionException("Unable to read CATSettings");
			}

			// Inquiry and Publish are created only after the URLs and credentials are set, since
			// they receive this connection.
			_inquiry = new Inquiry(this);
			_publish = new Publish(this);

			// Runs last, so a fully configured object exists even though construction fails when
			// the registry does not answer.
			pingUDDIRegistry();
		}

		/// <summary>
		/// This constructor allows to specify credentials to access the UDDI registry, not defined into the CATSettings
		/// </summary>
		[JavaThrownExceptionsAttribute("1;com/quavanex/catjwsinfra/uddi/UDDIConnectionException;")]
		public Connection( String inquiryUrl, String publishUrl, String publisherUsr, String publisherPwd )
		{
			// No registry check is made here, and the setters ignore null URLs, so a null argument
			// leaves that URL unset.
			_factory = UddiFactory.getInstance();
			_proxy = _factory.createProxy();

			setInquiryUrl(inquiryUrl);
			setPublishUrl(publishUrl);

			// As in the settings path, the password argument is expected to be Base64-encoded.
			if (publisherPwd != null)
				publisherPwd = StringImpl.createString(CATBase64Utils.decode(publisherPwd));
			setPublisherUsr(publisherUsr);
			setPublisherPwd(publisherPwd);

			_inquiry = new Inquiry(this);
			_publish = new Publish(this);
		}

		[JavaThrownExceptionsAttribute("1;com/quavanex/catjwsinfra/uddi/UDDIConnectionException;")]
		private void pingUDDIRegistry()
		{
			try
			{
				// A minimal tModel search with the "%" pattern serves only to prove the registry
				// responds; its result is discarded.
				_proxy.findTModel("%", null, null, null, 1);
			}
			catch (Exception ex)
			{
				// Any failure, including non-Java exceptions, is wrapped for tracing and then
				// reported as a connection failure.
				java.lang.Throwable wrappedException = ThrowableWrapper.wrapThrowable(ex);
				TraceUtils.traceException(Utils.getTrace(), wrappedException);
				throw new UDDIConnectionException("UDDI registry is not responding");
			}
		}

		public IUddiProxy getProxy()
		{
			return _proxy;
		}

		public Inquiry getInquiryProxy()
		{
			return _inquiry;
		}

		public Publish getPublishProxy()
		{
			return _publish;
		}

		public UddiFactory getFactory()
		{
			return _factory;
		}

		[JavaThrownExceptionsAttribute("1;com/quavanex/catjwsinfra/uddi/UDDIConnectionException;")]
		public void setInquiryUrl( String inquiryUrl )
		{
			try
			{
				// A null URL is ignored and a repeated value is a no-op, so the cached token
				// survives redundant calls.
				if (inquiryUrl != null && _inquiryUrl != inquiryUrl)
				{
					_inquiryUrl = inquiryUrl;
					// The field is assigned before the proxy call, so a malformed URL still leaves
					// the new value in _inquiryUrl.
					_proxy.setInquiryURL(inquiryUrl);
					TraceUtils.traceInfo(Utils.getTrace(), "Inquiry URL: " + inquiryUrl);
					_authInfo = null;	// force nwe authToken fetching
				}
			}
			catch (java.net.MalformedURLException e)
			{
				TraceUtils.traceException(Utils.getTrace(), e);
				throw new UDDIConnectionException("Invalid inquiry URL value");
			}
		}

		public String getInquiryUrl()
		{
			return _inquiryUrl;
		}

		[JavaThrownExceptionsAttribute("1;com/quavanex/catjwsinfra/uddi/UDDIConnectionException;")]
		public void setPublishUrl( String publishUrl )
		{
			try
			{
				if (publishUrl != null && _publishUrl != publishUrl)
				{
					// The field is updated before the proxy call, so it keeps the rejected value
					// if the proxy throws.
					_publishUrl = publishUrl;
					_proxy.setPublishURL(publishUrl);
					TraceUtils.traceInfo(Utils.getTrace(), "Publish URL: " + publishUrl);
					_authInfo = null;	// force nwe authToken fetching
				}
			}
			catch (java.net.MalformedURLException e)
			{
				TraceUtils.traceException(Utils.getTrace(), e);
				throw new UDDIConnectionException("Invalid publish URL value");
			}
		}

		public String getPublishUrl()
		{
			return _publishUrl;
		}

		public void setPublisherUsr( String publisherUsr )
		{
			// Setting credentials does not clear _authInfo, so a cached token stays in use until a
			// URL changes.
			TraceUtils.traceInfo(Utils.getTrace(), "Username: " + publisherUsr);
			_publisherUsr = publisherUsr;
		}

		public void setPublisherPwd( String publisherPwd )
		{
			// Only null or a masked placeholder reaches the trace, never the password.
			TraceUtils.traceInfo(Utils.getTrace(), "Password: " + (publisherPwd == null ? null : "********"));
			_publisherPwd = publisherPwd;
		}

		[JavaThrownExceptionsAttribute("1;com/quavanex/catjwsinfra/uddi/UDDIAuthenticationException;")]
		public String getAuthInfo()
		{
			// A token is fetched only when none is cached and both credentials are present;
			// otherwise the cached value or null is returned.
			if ((_authInfo == null) && (_publisherUsr != null) && (_publisherPwd != null))
			{
				try
				{
					IAuthToken authToken = _proxy.getAuthToken(_publisherUsr, _publisherPwd);
					// The token string is cached until a URL setter clears it.
					_authInfo = authToken.getAuthInfoString();
				}
				catch (Exception ex)
				{
					java.lang.Throwable wrappedException = ThrowableWrapper.wrapThrowable(ex);
					TraceUtils.traceException(Utils.getTrace(), wrappedException);
					throw new UDDIAuthenticationException("Unable to fetch authorization token information from UDDI registry");
				}
			}

			return _authInfo;
		}

		/// <summary>
		/// Java's clone(): a shallow copy of this object.
		/// </summary>
		[JavaThrownExceptionsAttribute("1;java/lang/CloneNotSupportedException;")]
		[JavaFlags(4227077)]
		public new Object MemberwiseClone()
		{
			ObjectImpl.clone( this );
			// The copy shares the proxy, factory, Inquiry and Publish objects, which still refer
			// to the original connection.
			return base.MemberwiseClone();
		}

		/// <summary>
		/// Java's toString(): the class name and the hash code in hexadecimal.
		/// </summary>
		[JavaFlags(4227073)]
		public override String ToString()
		{
			return ObjectImpl.jloToString( this );
		}
		String _inquiryUrl;
		String _publishUrl;
		String _publisherUsr;
		String _publisherPwd;
		/// <summary>
		/// Null means no token has been fetched since the last URL change.
		/// </summary>
		String _authInfo;

		UddiFactory _factory;
		IUddiProxy _proxy;

		Inquiry _inquiry;
		Publish _publish;
	}
}
