// Example: opens the top dialogs of the service directory (005) and of the UDDI registry (041), each made
// from its definition, in one CATSession whose environment is the file "DirectoryDialogs".
namespace DirectoryDialogs
{
	using System.Windows.Forms;
	using com.quavanex.catjsystem;

	public static class Program
	{
		/// <summary>Shows both dialogs; the URL given (default http://localhost:8080/dialogs/) is the server whose services they publish.</summary>
		[System.STAThread]
		public static void Main(string[] args)
		{
			System.Uri root = new System.Uri(args.Length > 0 ? args[0] : "http://localhost:8080/dialogs/");
			CATSession session = new CATSession(com.quavanex.catjsystem.catjsyenv.CATEnvironment.getEnvironment("DirectoryDialogs"));
			session.setProperty("HTTP.Server", root.Scheme + "://" + root.Authority);
			session.setProperty("HTTP.ContextPath", root.AbsolutePath.TrimEnd('/'));
			CATSession.setCurrentSession(session);
			Form directory = (Form)new com.quavanex.catjwsnameserver.catjwsservicedirectoryui.ServiceDirectoryController(null, "ServiceDirectory").getControl();
			Form uddi = (Form)new com.quavanex.catjwsnameserver.catjwsuddiui.UDDI(null, "UDDI").getControl();
			uddi.Show();
			Application.Run(directory);
		}
	}
}
