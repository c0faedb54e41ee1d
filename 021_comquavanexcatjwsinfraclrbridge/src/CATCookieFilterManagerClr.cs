/*
 * Wraps an exit and its two long values in a CATCookieFilterCpp and registers it with the static
 * CATCookieFilterManager; the wrapper returned by register is the handle to pass back to
 * unregister.
 */
namespace com.quavanex.catjwsinfra.clrbridge
{
	/// <summary>
	/// Manager of the CATICookieFilter.
    /// 
    /// Provide regsiter and unregister functionnalities.
	/// </summary>
	public class CATCookieFilterManagerClr : ICATCookieFilterManagerClr
	{   
	    
	    public CATCookieFilterManagerClr()
        {
        }
        
        public com.quavanex.catjsystem.CATICookieFilter register(ICATCookieFilterCpp cppExit, long data, long cookieFilterFct) 
        {
            com.quavanex.catjsystem.CATICookieFilter cookieFilterExit = new CATCookieFilterCpp(cppExit, data, cookieFilterFct);
            com.quavanex.catjsystem.CATCookieFilterManager.register(cookieFilterExit);
            // Keep this instance: CATCookieFilterCpp does not override Equals, so a new wrapper
            // built from the same arguments is a different object from the registered one.
            return cookieFilterExit;
        }
        
        public void unregister(com.quavanex.catjsystem.CATICookieFilter cookieFilterExit)
        {
            com.quavanex.catjsystem.CATCookieFilterManager.unregister(cookieFilterExit);
        }
	}
}
