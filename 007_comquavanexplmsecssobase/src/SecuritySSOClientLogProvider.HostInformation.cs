// The member of SecuritySSOClientLogProvider that its callers use (onAuthenticationSuccess/onAuthenticationFailure
// append it last, after the user line).
namespace com.quavanex.plmsecssobase
{
	public partial class SecuritySSOClientLogProvider
	{
		/// <summary>The machine and account the login came from, one "label: value" line each.</summary>
		private System.String getHostInformation()
		{
			java.lang.StringBuffer sb = new java.lang.StringBuffer();
			try
			{
				java.net.InetAddress host = java.net.InetAddress.getLocalHost();
				sb.append("Host name: " + host.getHostName() + "\n");
				sb.append("Host address: " + host.getHostAddress() + "\n");
			}
			catch (java.net.UnknownHostException)
			{
				sb.append("Host name: unknown\n");
			}
			sb.append("System user: " + java.lang.System.getProperty("user.name") + "\n");
			return sb.ToString();
		}
	}
}
