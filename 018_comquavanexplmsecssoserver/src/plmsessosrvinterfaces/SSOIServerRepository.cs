using com.quavanex.plmsecssobase;
using com.quavanex.catjsystem.catjsysso;

namespace com.quavanex.plmsecssoserver.plmsessosrvinterfaces
{
	/** @usage SSOIServerRepository :<br>
	*  	    Interface representing a SSO Repositories. <br></br> */
	[com.ms.vjsharp.cor.JavaInterfaces("1;com/quavanex/catjsystem/catjsysso/DirectoryAccessInterface;")]
	public interface SSOIServerRepository : DirectoryAccessInterface
	{ 
		/** 
		  * <p>Purpose : Initialize a Repository with options.</p>
		  * <br>
		  * @param string iServerName : Server Name hosting the directory
		  * @throws DirectoryAccessException
		  */
		int init(string iServerName);
		/** 
		  * <p>Purpose : Save a Repository back into Database.</p>
		  * <br>
		  * @throws DirectoryAccessException
		  */
		int save();
		/** 
		  * <p>Purpose : Rollback a Repository into Database.</p>
		  * <br>
		  * @throws DirectoryAccessException
		  */
		int rollback();
		/** 
		  * <p>Purpose : Gets the default application instance directory id for the given application type name and current user.</p>
		  * <br>
		  * @param string iUser : User name
		  * @param string iApplicationName : Application Name
		  * @return string
		  * @throws DirectoryAccessException
		  */
		string getDefaultInstanceName(string iUser, string iApplicationName);
		/** 
		  * <p>Purpose : Set the default application instance directory id for the given application type name and current user.</p>
		  * <br>
		  * @param string iUser : User name
		  * @param string iApplicationName : Application Name
		  * @param string iInstanceName : Application instance directory id
		  * @throws DirectoryAccessException
		  */
		void setDefaultInstanceName(string iUser, string iApplicationName, string iInstanceName);
		/** 
		  * <p>Purpose : Gets the user credentials for a given user, application and application instance.</p>
		  * <br>
		  * @param string iUser : User name
		  * @param string iApplication : Application Name
		  * @param string iInstanceName : Service instance name
		  * @return array of SSOCredential (login, password)
		  * @throws DirectoryAccessException
		  */
		SSOCredential[] getUserCredentials(string iUser, string iApplication, string iInstanceName);
		/** 
		  * <p>Purpose : Sets the user credentials for a given user, service and for a given application instance (or "default" application instance).</p>
		  * <br>
		  * @param string iUser : User name
		  * @param string iApplication : Application Name
		  * @param string iInstanceName : Service instance name
		  * @param array of SSOCredential iValues : login and password
		  * @throws DirectoryAccessException
		  */
		int setUserCredentials(string iUser, string iApplication, string iInstanceName, SSOCredential[] iValues);
		/** 
		  * <p>Purpose : Unset all user credentials for an application and instance name.</p>
		  * <br>
		  * @param string iUser : User name
		  * @param string iApplicationName : Application Name
		  * @param string iInstanceName : Service instance name
		  * @throws DirectoryAccessException
		  */
		void unsetUserCredentials(string iUser, string iApplicationName, string iInstanceName);
		/** 
		  * <p>Purpose : Gets all registered Applications.</p>
		  * <br>
		  * @return string[]
		  * @throws DirectoryAccessException
		  */
		string[] getAllRegisteredApplication();
		/** 
		  * <p>Purpose : Gets authorized SSOApplicationDescriptors.</p>
		  * <br>
		  * @param string iApplicationName : Application name
		  * @return SSOApplicationDescriptors array
		  * @throws DirectoryAccessException
		  */
		SSOCredentialDescriptor[] getApplicationDescriptors(string iApplicationName);
		/** 
		  * <p>Purpose : Retrieves name of all application instances registered in the repository for a given application name</p>
		  * <br>
		  * @param string iUser : User name
		  * @param string iApplicationName : Application Name
		  * @return string[]
		  * @throws DirectoryAccessException
		  */
		string[] getUserApplicationInstances(string iUser, string iApplicationName);
		/** 
		  * <p>Purpose : Retrieves name of all registered SSO users name.</p>
		  * <br>
		  * @return string[]
		  * @throws DirectoryAccessException
		  */
		string[] getAllSSOUsers();
	}
}
