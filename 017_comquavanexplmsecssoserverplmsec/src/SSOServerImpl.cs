// The SSO server service that 016 (InternalServiceManager: SSO_CLASS and SSO_ADMIN_CLASS, both this
// class) and 006 (SecuritySSOJClientImpl.getServer) name by string. It serves the interfaces
// (018 SSOIServer, SSOIServerAdmin): the calls of the current session's user go to the repository that
// SSORepositoryFactory names (resources/sso/SSOServer.properties), else to the file repository SSORepository.
using com.quavanex.plmsecssobase;
using com.quavanex.catjsystem;
using com.quavanex.plmsecssoserver.plmsessosrvinterfaces;

namespace com.quavanex.plmsecssoserver.plmsecssosrvimpl
{
	/// <summary>
	/// Every call picks its repository again through getRepository. The methods without a user
	/// argument pass getAuthenticatedUsername to their BySSOUsername form, so both interfaces share
	/// one path for each operation.
	/// </summary>
	public class SSOServerImpl : SSOIServer, SSOIServerAdmin
	{
		private SSOIServerRepository getRepository()
		{
			CATSession session = CATSession.getCurrentSession();
			// The factory is built from the session's CATInstallPath value, which is empty when
			// unset. When the factory names no repository, the file-based SSORepository is used
			// instead.
			SSOIServerRepository repository = new SSORepositoryFactory(session.getEnv().getValue("CATInstallPath", "")).getSSORepository();
			return repository != null ? repository : new SSORepository();
		}

		/// <summary>The user of the current session.</summary>
		public virtual string getAuthenticatedUsername()
		{
			CATSession session = CATSession.getCurrentSession();
			// With no session or no user, the result is the empty string, not null.
			return (session == null || session.getUser() == null) ? "" : session.getUser().getID();
		}

		/// <summary>The SSO token of the current session as the credential named "SSO".</summary>
		public virtual SSOCredential getSSOToken()
		{
			SSOCredential token = new SSOCredential();
			token.setCredentialName("SSO");
			token.setOwner(getAuthenticatedUsername());
			// A missing SSOToken property gives an empty credential value.
			object value = CATSession.getCurrentSession().getProperty("SSOToken");
			token.setCredentialValue(value == null ? "" : value.ToString());
			return token;
		}

		/// <summary>
		/// These lookups forward directly to the repository chosen by getRepository, with no
		/// filtering by the current user.
		/// </summary>
		public virtual SSOCredentialDescriptor[] getApplicationDescriptors(string iApplicationName)
		{
			return getRepository().getApplicationDescriptors(iApplicationName);
		}

		public virtual string[] getAllRegisteredApplication()
		{
			return getRepository().getAllRegisteredApplication();
		}

		public virtual string[] getAllSSOUsers()
		{
			return getRepository().getAllSSOUsers();
		}

		public virtual string[] getAuthorizedApplications()
		{
			SSOIServerRepository repository = getRepository();
			string user = getAuthenticatedUsername();
			java.util.Vector authorized = new java.util.Vector();
			// Each registered application is checked for the current user in the repository's
			// order. An isAuthorised result of 0 counts as authorised.
			string[] applications = repository.getAllRegisteredApplication();
			for (int i = 0; i < applications.Length; i++)
				if (repository.isAuthorised(user, applications[i]) == 0)
					authorized.addElement(applications[i]);
			string[] result = new string[authorized.size()];
			authorized.copyInto(result);
			return result;
		}

		public virtual string getDefaultInstanceName(string iApplicationName)
		{
			// This is the current-user form. The BySSOUsername form lets the caller name the user.
			return getDefaultInstanceNameBySSOUsername(getAuthenticatedUsername(), iApplicationName);
		}

		public virtual string getDefaultInstanceNameBySSOUsername(string iUser, string iApplicationName)
		{
			return getRepository().getDefaultInstanceName(iUser, iApplicationName);
		}

		public virtual string[] getUserApplicationInstances(string iApplicationName)
		{
			return getUserApplicationInstancesBySSOUsername(getAuthenticatedUsername(), iApplicationName);
		}

		public virtual string[] getUserApplicationInstancesBySSOUsername(string iUser, string iApplicationName)
		{
			return getRepository().getUserApplicationInstances(iUser, iApplicationName);
		}

		public virtual SSOCredential[] getUserCredentials(string iApplicationTypeName, string iApplicationInstanceName)
		{
			return getUserCredentialsBySSOUsername(getAuthenticatedUsername(), iApplicationTypeName, iApplicationInstanceName);
		}

		public virtual SSOCredential[] getUserCredentialsBySSOUsername(string iUser, string iApplication, string iInstanceName)
		{
			return getRepository().getUserCredentials(iUser, iApplication, iInstanceName);
		}

		public virtual bool isSSOUserAuthorized(string iApplicationName)
		{
			return isSSOUserAuthorizedBySSOUsername(getAuthenticatedUsername(), iApplicationName);
		}

		public virtual bool isSSOUserAuthorizedBySSOUsername(string iUser, string iApplicationName)
		{
			// Only 0 from isAuthorised counts as authorised, the same test
			// getAuthorizedApplications uses.
			return getRepository().isAuthorised(iUser, iApplicationName) == 0;
		}

		public virtual int setDefaultInstanceName(string iApplicationName, string iInstanceName)
		{
			return setDefaultInstanceNameBySSOUsername(getAuthenticatedUsername(), iApplicationName, iInstanceName);
		}

		public virtual int setDefaultInstanceNameBySSOUsername(string iUser, string iApplicationName, string iInstanceName)
		{
			// The repository call gives back no value here, so 0 is returned unless it throws.
			getRepository().setDefaultInstanceName(iUser, iApplicationName, iInstanceName);
			return 0;
		}

		public virtual int setUserCredentials(string iApplicationTypeName, string iApplicationInstanceName, SSOCredential[] iCredentials, bool iDefault)
		{
			return setUserCredentialsBySSOUsername(getAuthenticatedUsername(), iApplicationTypeName, iApplicationInstanceName, iCredentials, iDefault);
		}

		/// <summary>Stores the credentials; iDefault also makes the instance the user's default one.</summary>
		public virtual int setUserCredentialsBySSOUsername(string iUser, string iApplication, string iInstanceName, SSOCredential[] iValues, bool iDefault)
		{
			SSOIServerRepository repository = getRepository();
			// The credentials are stored first. The default instance is set only when iDefault is
			// true, and rc reports only the store.
			int rc = repository.setUserCredentials(iUser, iApplication, iInstanceName, iValues);
			if (iDefault)
				repository.setDefaultInstanceName(iUser, iApplication, iInstanceName);
			return rc;
		}

		public virtual int unsetUserCredentials(string iUser, string iApplicationName, string iInstanceName)
		{
			// As with setDefaultInstanceName, 0 is returned unless the repository throws.
			getRepository().unsetUserCredentials(iUser, iApplicationName, iInstanceName);
			return 0;
		}

		/// <summary>The credentials of the users, every application and instance, as written by SSOCredential.writeArrayOfSSOCredentialAsXml.</summary>
		public virtual string exportUserCredentials(string[] iUsers)
		{
			SSOIServerRepository repository = getRepository();
			string[] applications = repository.getAllRegisteredApplication();
			java.util.Vector all = new java.util.Vector();
			// The loop goes through user, registered application, the user's instances and then
			// credentials. For example, 2 users and 3 applications, each user with one instance
			// holding 2 credentials, gives 12 entries in one XML text.
			for (int u = 0; u < iUsers.Length; u++)
				for (int a = 0; a < applications.Length; a++)
				{
					string[] instances = repository.getUserApplicationInstances(iUsers[u], applications[a]);
					for (int i = 0; i < instances.Length; i++)
					{
						SSOCredential[] credentials = repository.getUserCredentials(iUsers[u], applications[a], instances[i]);
						for (int c = 0; c < credentials.Length; c++)
							all.addElement(credentials[c]);
					}
				}
			SSOCredential[] result = new SSOCredential[all.size()];
			all.copyInto(result);
			return SSOCredential.writeArrayOfSSOCredentialAsXml(result);
		}

		/// <summary>Stores each credential of the export text under its owner, application and instance.</summary>
		public virtual int importCredentials(string iXmlCredentialsImportContent)
		{
			SSOIServerRepository repository = getRepository();
			SSOCredential[] credentials = SSOCredential.readArrayOfSSOCredentialFromXML(iXmlCredentialsImportContent);
			// Each credential is stored alone under its own owner, application type and instance
			// id, so one import can cover several users. Null entries are skipped, and 0 is
			// returned whatever setUserCredentials reports.
			for (int c = 0; c < credentials.Length; c++)
				if (credentials[c] != null)
					repository.setUserCredentials(credentials[c].getOwner(), credentials[c].getCredentialApplicationType(), credentials[c].getCredentialApplicationID(), new SSOCredential[] { credentials[c] });
			return 0;
		}
	}
}
