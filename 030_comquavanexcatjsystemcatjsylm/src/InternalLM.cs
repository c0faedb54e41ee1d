using System;
using com.quavanex.catjsystem.catjsylm;

namespace com.quavanex.catjsystem.catjsylm
{
	/// <summary>
	/// Java to C# conversion for package com.quavanex.catjsystem.catjsylm
	/// </summary>
	// the interface's constant (interfaces hold no constants on net48)
	public static class InternalLM_Fields
	{
		/// <summary>
		/// returned when an error occured during license checkout.</summary>
		public const int NULL_TRANID = - 1;
	}

	public interface InternalLM
	{
		
		/// <summary>
		/// Initialize the InternalLM variables. Must be called
		/// prior to any license check.
		/// </summary>
		void init();
		
		
		/// <summary> 
		/// Requests the license associated to the given product id.
		/// </summary>
		/// <returns>  a transaction id or NULL_TRANID if an error occured.
		/// </returns>
		/// <exception cref="CATLMException">when error
		/// </exception>
		int request(int id);
		
		
		/// <summary> 
		/// Checks that all the license checked out by the transaction
		/// identified by tranID are alive, i.e have non expired lease.
		/// </summary>
		/// <exception cref="CATLMException">when a license has been lost.
		/// </exception>
		void check(int tranID);
		
		
		/// <summary>
		/// Releases the license identified by the given license id.
		/// </summary>
		void release(int tranID);
		
		
		/// <summary> 
		/// Returns the currently used servers hostnames.  
		/// </summary>
		string[] getServerArray();


		/// <summary> 
		/// Returns all available licenses.  
		/// </summary>
		int[] getLicenseArray();

		/// <summary> 
		/// Stringyfy the license manager variables.
		/// </summary>
		String ToString();
	}
}
