// The loading code of SSORepositoryFactory: it fills its fields (ssoProp, the key constants,
// _ssoClientFileLocation) for the SSO server (017 SSOServerImpl).
using com.quavanex.plmsecssoserver.plmsessosrvinterfaces;

namespace com.quavanex.plmsecssoserver
{
	public partial class SSORepositoryFactory
	{
		/// <summary>
		/// Reads resources/sso/SSOServer.properties, the first found along the install path (once per
		/// process): the repository class and name, and the log writer class.
		/// </summary>
		public SSORepositoryFactory(string iInstallPath)
		{
			lock (typeof(SSORepositoryFactory))
			{
				if (ssoProp == null)
				{
					java.util.Properties properties = new java.util.Properties();
					java.io.File file = com.quavanex.catjsystem.CATUtilities.searchFile(iInstallPath, _ssoClientFileLocation);
					if (file != null)
					{
						java.io.InputStream input = new java.io.FileInputStream(file);
						try { properties.load(input); } finally { input.close(); }
					}
					ssoProp = properties;
				}
			}
			_classname = ssoProp.getProperty(REPOSITORY_CLASSNAME);
			_repositoryName = ssoProp.getProperty(REPOSITORY_NAME);
			_logWriterClassname = ssoProp.getProperty(LOG_WRITER_CLASSNAME);
		}

		/// <summary>
		/// A new repository of the configured class, initialised with the configured name; null when
		/// no class is configured.
		/// </summary>
		public virtual SSOIServerRepository getSSORepository()
		{
			if (_classname == null)
				return null;
			SSOIServerRepository repository = (SSOIServerRepository)java.lang.Class.forName(_classname.Trim()).newInstance();
			repository.init(_repositoryName);
			return repository;
		}

		/// <summary>A new log writer of the configured class, or null when none is configured.</summary>
		public virtual ISSOLogContentWriter getSSOLogWriter()
		{
			return _logWriterClassname == null ? null : (ISSOLogContentWriter)java.lang.Class.forName(_logWriterClassname.Trim()).newInstance();
		}
	}
}
