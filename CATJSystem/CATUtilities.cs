// Part of the maker's framework (com.quavanex.catjsystem), used by 014 017 033.
namespace com.quavanex.catjsystem
{
	/// <summary>File look-ups along a path list such as CATInstallPath (entries joined by the path separator).</summary>
	public class CATUtilities
	{
		/// <summary>The first entry of the path list under which the relative file exists, or null.</summary>
		public static java.io.File searchFile(string pathList, string relativePath)
		{
			if (pathList == null) return null;
			foreach (string dir in pathList.Split(java.io.File.pathSeparatorChar))
			{
				if (dir.Length == 0) continue;
				java.io.File file = new java.io.File(dir, relativePath);
				if (file.exists()) return file;
			}
			return null;
		}

		/// <summary>
		/// Names (without directory and extension) of the files ending in the extension found in
		/// the sub-directory of any entry of the path list, each once.
		/// </summary>
		public static string[] searchFileNames(string pathList, string subDirectory, string extension)
		{
			java.util.Vector names = new java.util.Vector();
			if (pathList != null)
				foreach (string dir in pathList.Split(java.io.File.pathSeparatorChar))
				{
					string sub = System.IO.Path.Combine(dir, subDirectory);
					if (dir.Length == 0 || !System.IO.Directory.Exists(sub)) continue;
					foreach (string f in System.IO.Directory.GetFiles(sub, "*" + extension))
					{
						string name = System.IO.Path.GetFileName(f);
						name = name.Substring(0, name.Length - extension.Length);
						if (!names.contains(name)) names.addElement(name);
					}
				}
			string[] result = new string[names.size()];
			names.copyInto(result);
			return result;
		}
	}
}
