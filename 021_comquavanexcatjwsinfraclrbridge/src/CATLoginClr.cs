/*
 * Registers and unregisters login exits with the static CATLogin registry, wrapping each exit and
 * its three long values in a CATLoginCpp.
 */
namespace com.quavanex.catjwsinfra.clrbridge
{
	using com.quavanex.catjsystem;

	/// <summary>
	/// Summary description for CATLoginClr.
	/// </summary>
	public class CATLoginClr : ICATLoginClr
	{
		public CATLoginClr()
		{
		}
        
        public CATILogin register(ICATLoginCpp cppExit, long data, long loginFct, long proxyLoginFct)
        {
            CATILogin loginExit = new CATLoginCpp(cppExit, data, loginFct, proxyLoginFct);
            CATLogin.register(loginExit);
            // Keep the returned object, since it is what unregister needs.
            return loginExit;
        }

        public void unregister(CATILogin loginExit)
        {
            CATLogin.unregister(loginExit);
        }
	}
}
