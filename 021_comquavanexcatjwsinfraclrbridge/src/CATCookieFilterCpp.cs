/*
 * Adapts an ICATCookieFilterCpp exit to the CATICookieFilter interface, storing two long values at
 * construction and passing them back unchanged with every filterCookies call.
 */
namespace com.quavanex.catjwsinfra.clrbridge
{
	public class CATCookieFilterCpp : com.quavanex.catjsystem.CATICookieFilter
	{   
		private long                    _data;
		private long                    _cookieFilterFct;
		private ICATCookieFilterCpp    _cppExit;
		    
	    public CATCookieFilterCpp(ICATCookieFilterCpp cppExit, long data, long cookieFilterFct)
        {
            this._cppExit = cppExit;
            this._data = data;
            this._cookieFilterFct = cookieFilterFct;
        }

        public string[] filterCookies(string[] cookies)
        {
            // The cookie array goes to the exit as given, and the exit's returned array becomes
            // the result.
            return _cppExit.filterCookies(cookies, _data, _cookieFilterFct);
        }
	}
}
