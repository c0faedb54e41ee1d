// Part of the maker's framework (com.quavanex.catjsystem.catjsysso), used by 018 SSOIServerRepository, 017 SSORepository.
namespace com.quavanex.catjsystem.catjsysso
{
	/// <summary>A directory of users that answers authorisation and credential questions.</summary>
	[com.ms.vjsharp.cor.JavaInterface]
	public interface DirectoryAccessInterface
	{
		/// <summary>0 when the user may use the application, otherwise not 0.</summary>
		int isAuthorised(string iUser, string iApplication);

		/// <summary>0 when the credential the client gives for the user is accepted.</summary>
		int check(string iUser, string iCredentialClient, string iInfo);

		/// <summary>Appends the named information of the user for the application to oValue; 0 on success.</summary>
		int getApplicationInfo(string iUser, string iApplication, string iSystem, string infoName, java.lang.StringBuffer oValue, string iSecurityManagerCredential);
	}
}
