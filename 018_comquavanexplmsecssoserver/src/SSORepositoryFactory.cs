/*
 * Defines SSO repository configuration key names, a properties file path and a static Properties
 * slot, plus instance fields, of which the repository name is exposed by a getter.
 */
using java.util;
using java.lang;

namespace com.quavanex.plmsecssoserver
{
	public partial class SSORepositoryFactory
	{
		static private Properties ssoProp = null;

		public const string REPOSITORY_CLASSNAME = "SSORepositoryClassname" ;
		public const string REPOSITORY_NAME = "SSORepositoryName" ;
		public const string LOG_WRITER_CLASSNAME = "SSOLogWriter";

		private string _classname;
		private string _repositoryName;
		private	string _logWriterClassname;

		private const string _ssoClientFileLocation = "resources/sso/SSOServer.properties";


		public virtual string getSSORepositoryName()
		{
			// Yields null unless the field has been assigned.
			return  _repositoryName;
		}
	}
}
