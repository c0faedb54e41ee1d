// Part of the maker's dialog framework (com.quavanex.catjdialog), used by 005 041.
using System.Windows.Forms;

namespace com.quavanex.catjdialog
{
	/// <summary>
	/// A dialog written by the application: a window when it has no parent, else a panel in its
	/// parent. It is made from its definition and its texts come from the message catalog, both
	/// named by its catalog.
	/// </summary>
	public class CATUserDialog : CATDialog
	{
		private readonly string _catalog;
		private readonly com.quavanex.catjsystem.CATSession _session;

		public CATUserDialog()
		{
		}

		public CATUserDialog(CATDialog iParent, string iName, string iCatalog)
			: base(iParent, iName, iParent == null ? (Control)new Form { ClientSize = new System.Drawing.Size(640, 480) } : new Panel { Dock = DockStyle.Fill, AutoScroll = true })
		{
			_catalog = iCatalog;
			_session = com.quavanex.catjsystem.CATSession.getCurrentSession();
			if (getControl() is Form form) form.Text = iName;
			build();
		}

		public virtual string getCatalog() { return _catalog; }

		/// <summary>The session the dialog was made in (that of its parent when it has one).</summary>
		public override com.quavanex.catjsystem.CATSession getSession()
		{
			return getParent() != null ? getParent().getSession() : (_session ?? base.getSession());
		}

		/// <summary>
		/// Makes the dialog from its definition, the file "resources/dialogs/&lt;catalog&gt;.dialog" found
		/// along CATInstallPath of the session's environment: one element a line, in the order they
		/// show, "&lt;path&gt; = &lt;class&gt; [&lt;notification&gt; &lt;callback&gt;]..." (the path is the element's
		/// name after the path of the element holding it and a '.'; the class is one of this framework or
		/// of the dialog's namespace, made with its parent and name). Each element goes into the
		/// dialog's field named "_" and the element's name with a small first letter, shows the catalog
		/// text "&lt;path&gt;.Title" (the dialog itself "Title"), and its notifications call the dialog's
		/// callbacks. Then the dialog's onCreate is called. Without a definition the dialog stays empty.
		/// </summary>
		private void build()
		{
			com.quavanex.catjsystem.CATSession session = getSession();
			com.quavanex.catjsystem.catjsyenv.CATEnvironment env = session == null ? null : session.getEnv();
			java.io.File file = com.quavanex.catjsystem.CATUtilities.searchFile(env == null ? null : env.getValue("CATInstallPath", null),
				"resources" + java.io.File.separator + "dialogs" + java.io.File.separator + _catalog + ".dialog");
			if (file == null) return;
			com.quavanex.catjsystem.CATMessageCatalog catalog = session.getMessageCatalog();
			if (catalog.get(_catalog, "Title") != null) setTitle(catalog.get(_catalog, "Title"));
			System.Collections.Generic.Dictionary<string, CATDialog> elements = new System.Collections.Generic.Dictionary<string, CATDialog> { { "", this } };
			System.Collections.Generic.List<System.Action> callbacks = new System.Collections.Generic.List<System.Action>();
			foreach (string line in System.IO.File.ReadAllLines(file.getPath()))
			{
				int eq = line.IndexOf('=');
				if (eq < 0 || line.TrimStart().StartsWith("#")) continue;
				string path = line.Substring(0, eq).Trim();
				string[] words = line.Substring(eq + 1).Split((char[])null, System.StringSplitOptions.RemoveEmptyEntries);
				int dot = path.LastIndexOf('.');
				string name = path.Substring(dot + 1);
				System.Type type = typeof(CATDialog).Assembly.GetType(typeof(CATDialog).Namespace + "." + words[0])
					?? GetType().Assembly.GetType(GetType().Namespace + "." + words[0], true);
				CATDialog element = (CATDialog)System.Activator.CreateInstance(type, elements[dot < 0 ? "" : path.Substring(0, dot)], name);
				elements[path] = element;
				System.Reflection.FieldInfo field = GetType().GetField("_" + char.ToLowerInvariant(name[0]) + name.Substring(1));
				if (field != null) field.SetValue(this, element);
				string title = catalog.get(_catalog, path + ".Title");
				if (title != null) element.setTitle(title);
				for (int i = 1; i + 1 < words.Length; i += 2)
				{
					string notification = words[i], callback = words[i + 1];
					callbacks.Add(() => element.addCallback(notification, this, callback));
				}
			}
			// joined once all elements stand, so no callback runs on a dialog made in part
			foreach (System.Action join in callbacks) join();
			System.Reflection.MethodInfo onCreate = GetType().GetMethod("onCreate", new[] { typeof(CATDialog), typeof(CATNotification), typeof(object) });
			if (onCreate != null) onCreate.Invoke(this, new object[] { this, new CATNotification("Create"), null });
		}
	}
}
