using System;
namespace com.quavanex.selveto.ipdif
{
	
	/// <summary>Creation Date: 19.07.2000 2:58:24 PM
	/// Login to IPD Server
	/// </summary>
	/// 
	
	public interface IPDLogin
	{
		/// 
		/// <summary>This method login to the IPD server and create project structure.
		/// Use destroy method to logout</summary>
		/// <param name="name">; username identifier what is necessary to login
		/// </param>
		/// <param name="pass">; password to protect the objects
		/// </param>
		/// <returns> the client id
		/// </returns>
		int login(String name, String pass);
		/// <summary>
		/// logout takes the client id returned by login, so that id must be kept for the whole
		/// session.
		/// </summary>
		void logout(int clientId);
	}
}
