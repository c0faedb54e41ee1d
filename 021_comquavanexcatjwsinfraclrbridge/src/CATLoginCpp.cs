/*
 * Adapts an ICATLoginCpp exit to CATILogin, so that both login calls go to the exit along with the
 * shared _data value and the long value stored for that call.
 */
namespace com.quavanex.catjwsinfra.clrbridge
{
	public class CATLoginCpp : com.quavanex.catjsystem.CATILogin
	{   
		private long                    _data;
		private long                    _loginFct;
		private long                    _proxyLoginFct;		
		private ICATLoginCpp _cppExit;
		    
	    public CATLoginCpp(ICATLoginCpp cppExit, long data, long loginFct, long proxyLoginFct)
        {
            this._cppExit = cppExit;
            this._data = data;
            this._loginFct = loginFct;        
            this._proxyLoginFct = proxyLoginFct;
        }

        public  string[] login(string header)
        {
            return _cppExit.login(header, _data, _loginFct);
        }
        
        public  string[] proxyLogin(string header)
        {
            // proxyLogin passes _proxyLoginFct where login passes _loginFct; both pass the header
            // and _data unchanged.
            return _cppExit.proxyLogin(header, _data, _proxyLoginFct);
        }
	}
}
