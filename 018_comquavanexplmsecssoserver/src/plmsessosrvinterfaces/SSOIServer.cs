using System;
using System.Runtime.InteropServices;
using com.quavanex.plmsecssobase;

namespace com.quavanex.plmsecssoserver.plmsessosrvinterfaces
{
	/** 
	* <p>Shared service Interface for the P&O SSO server service.</p> 
	* This shared service is used to get/set user credentials for authorized
	* SSO applications.
	*/
	[Guid("c5ad54a0-4694-457b-8b83-ea4d44ebae8c")]
	public interface SSOIServer
	{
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
		  * <p>Get user credential for given application type and application directory instance. </p>
		* @throws CATServiceException
		* @param iApplicationTypeName
		* @param iApplicationInstanceName
		  */
		SSOCredential[] getUserCredentials(string iApplicationTypeName, string iApplicationInstanceName);
		/** 
		  * <p>Is the authenticated user authorized to use an SSO Application</p>
		* @param iApplicationName : application name to verify if user has SSO rights
		* @return true if SSO is authorized for given application
		* @throws CATServiceException
		  */
		bool isSSOUserAuthorized(string iApplicationName);
		/** 
		  * <p>Sets a new SSO default application instance directory id for current user</p>
		* @param iApplicationName
		* @param iInstanceName
		* @throws CATServiceException
		  */
		int setDefaultInstanceName(string iApplicationName, string iInstanceName);
		/** 
		  * <p>Sets user credentials for given application type and application directory instance. </p>
		* @param iApplicationTypeName
		* @param iApplicationInstanceName
		* @param iCredentials
		* @param iDefault
		* @throws CATServiceException
		  */
		int setUserCredentials(string iApplicationTypeName, string iApplicationInstanceName, SSOCredential[] iCredentials, bool iDefault);
	}
}
