namespace com.quavanex.catjsystem.catjsylm
{
	/// <summary>
	/// Java to C# conversion for package com.quavanex.catjsystem.catjsylm
	/// </summary>
	public interface CATLMLicenseListener
	{
		
		/// <summary> 
		/// Called back by the license manager when a check failed, i.e.
		/// one or more licenses are lost.
		/// </summary>
		void checkFailed(CATLMLicenseEvent event_);
	}
}
