/*
 * COM-facing wrapper in which each instance creates its own ServerManagerLauncher at construction
 * and forwards start and stop to it.
 */
using com.quavanex.catjwsinfra.catjwsicppdispatcher;

namespace com.quavanex.catjwsinfra.clrbridge
{
	public class ServerManagerLauncherClr : IServerManagerLauncherClr
	{
	    ServerManagerLauncher _launcher;
	    public ServerManagerLauncherClr()
		{
			_launcher = new ServerManagerLauncher();
		}

		public void start(int port)
		{
                    _launcher.start(port);
		}
		public void stop()
		{
                    _launcher.stop();
		}
    }
}
