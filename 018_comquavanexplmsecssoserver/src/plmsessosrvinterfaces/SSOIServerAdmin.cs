using System;
using System.Runtime.InteropServices;
using com.quavanex.plmsecssobase;

namespace com.quavanex.plmsecssoserver.plmsessosrvinterfaces
{
	/** 
	* Shared service Interface for the administration of the P&O SSO server service.
	*/
	[Guid("50861b06-e434-4e2c-a440-a78a600540ce")]
	public interface SSOIServerAdmin
	{
		/** 
		  * <p>Export stored user credentials. </p>
		* @param iUsers
		* @throws CATServiceException
		  */
		string exportUserCredentials(string[] iUsers);
		/**
		* Gets all registered applications.
		* @throws CATServiceException
		*/
		string[] getAllRegisteredApplication();
		/** 
		  * <p>Get list of all possible SSO authorized users. </p>
		* @throws CATServiceException
		  */
		string[] getAllSSOUsers();
		/** 
		  * <p>Get authorized SSOApplicationDescriptors. </p>
		* @param iApplicationName
		* @throws CATServiceException
		  */
		SSOCredentialDescriptor[] getApplicationDescriptors(string iApplicationName);
		/** 
		  * <p>Get the name of the authenticated user. </p>
		* @throws CATServiceException
		  */
		string getAuthenticatedUsername();
		/** 
		  * <p>Get authorized application list for current user. </p>
		* @throws CATServiceException
		  */
		string[] getAuthorizedApplications();
		/**
		* Gets the default application instance directory id for the given application type name
		* @param iApplicationName
		* @throws CATServiceException
		*/
		string getDefaultInstanceName(string iApplicationName);
		/** 
		  * <p>Gets the default application <b>user</b> instance directory id for the given application <b>user</b> and type name. </p>
		* @param iUser
		* @param iApplicationName
		* @throws CATServiceException
		  */
		string getDefaultInstanceNameBySSOUsername(string iUser, string iApplicationName);
		/** 
		  * <p>Get user token to access application SSO from another machine.<p>
		* <p>Call on the SSO server with a valid SSO context.</p>
		* @throws CATServiceException
		  */
		SSOCredential getSSOToken();
		/** 
		  * <p>Get application instance list for current user. </p>
		* @param iApplicationName
		* @throws CATServiceException
		  */
		string[] getUserApplicationInstances(string iApplicationName);
		/** 
		  * <p>Get application <b>user</b> instance list. </p>
		* @param iUser
		* @param iApplicationName
		* @throws CATServiceException
		  */
		string[] getUserApplicationInstancesBySSOUsername(string iUser, string iApplicationName);
		/** 
		  * <p>Get user credential for given application type and application directory instance. </p>
		* @throws CATServiceException
		* @param iApplicationTypeName
		* @param iApplicationInstanceName
		  */
		SSOCredential[] getUserCredentials(string iApplicationTypeName, string iApplicationInstanceName);
		/** 
		  * <p>Get user credential for given application type and application directory instance.</p>
		* @throws CATServiceException
		* @param iUser
		* @param iApplication
		* @param iInstanceName
		  */
		SSOCredential[] getUserCredentialsBySSOUsername(string iUser, string iApplication, string iInstanceName);
		/** 
		  * <p>Import credentials. </p>
		* @param iXmlCredentialsImportContent
		* @throws CATServiceException
		  */
		int importCredentials(string iXmlCredentialsImportContent);
		/** 
		  * <p>Is the authenticated user authorized to use an SSO Application</p>
		* @param iApplicationName : application name to verify if user has SSO rights
		* @return true if SSO is authorized for given application
		* @throws CATServiceException
		  */
		bool isSSOUserAuthorized(string iApplicationName);
		/** 
		  * <p>Is the SSO <b>user</b> authorized to use an SSO Application.</p>
		* @param iUser
		* @param iApplicationName
		* @throws CATServiceException
		  */
		bool isSSOUserAuthorizedBySSOUsername(string iUser, string iApplicationName);
		/** 
		  * <p>Sets a new SSO default application instance directory id for current user</p>
		* @param iApplicationName
		* @param iInstanceName
		* @throws CATServiceException
		  */
		int setDefaultInstanceName(string iApplicationName, string iInstanceName);
		/** 
		  * <p>Sets user default application instance directory id for given user <b>SSO user</b> name</p>
		* @param iUser
		* @param iApplicationName
		* @param iInstanceName
		* @throws CATServiceException
		  */
		int setDefaultInstanceNameBySSOUsername(string iUser, string iApplicationName, string iInstanceName);
		/** 
		  * <p>Sets user credentials for given application type and application directory instance. </p>
		* @param iApplicationTypeName
		* @param iApplicationInstanceName
		* @param iCredentials
		* @param iDefault
		* @throws CATServiceException
		  */
		int setUserCredentials(string iApplicationTypeName, string iApplicationInstanceName, SSOCredential[] iCredentials, bool iDefault);
		/** 
		  * <p>Sets user credentials for given application type and application directory instance. </p>
		* @param iUser
		* @param iApplication
		* @param iInstanceName
		* @param iValues
		* @param iDefault
		* @throws CATServiceException
		  */
		int setUserCredentialsBySSOUsername(string iUser, string iApplication, string iInstanceName, SSOCredential[] iValues, bool iDefault);
		/** 
		  * <p>Unset all user credentials. </p>
		* @param iUser
		* @param iApplicationName
		* @param iInstanceName
		* @throws CATServiceException
		  */
		int unsetUserCredentials(string iUser, string iApplicationName, string iInstanceName);
	}
}
