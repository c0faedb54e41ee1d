namespace com.quavanex.plmsecssoserver.plmsessosrvinterfaces
{
	/** 
	* <p>Writes log content for the SSO server.</p>
	*/
	public interface ISSOLogContentWriter
	{
		/**
		* <p>This operation is used to log content for the SSO Server that should
		* be written.</p>
		  * @param iData
		* 			  Log content to write.
		  */
		void saveLogData(string iData);
	}
}
