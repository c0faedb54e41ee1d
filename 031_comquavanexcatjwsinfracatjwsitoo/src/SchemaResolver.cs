/*
 * Resolves URIs while schemas load. When the caller gives no base, the base given at construction
 * is used, and URIs with schemes other than file are combined as they are. File URIs become local
 * paths that must exist on disk. If such a path is absent, getFileInConcatenation cuts it after
 * the last folder name of the first CATInstallPath entry and retries that tail under every entry
 * in turn. When no file is found it throws IllegalStateException, and that exception passes out of
 * ResolveUri.
 */
using System.Xml;
using com.quavanex.catjsystem;
using com.quavanex.catjsystem.catjsyenv;
using com.quavanex.catjwsinfra;
using com.ms.vjsharp.cor;
using com.ms.vjsharp.lang;
using global::java.lang;
using global::java.util;
using System;

namespace com.quavanex.catjwsinfra.catjwsitools.frontend.wsdl
{
	public class SchemaResolver: XmlUrlResolver
	{
		[JavaFlags(24)]
		public static readonly CATTrace _trace = global::com.quavanex.catjsystem.CATTrace.getTrace(typeof(SchemaResolver));
		
		[JavaFlags(0)]
		public Uri _baseUri;
		
		public SchemaResolver(Uri baseUri)
		{
            this._baseUri = baseUri;
		}
		
	    public override Uri ResolveUri(Uri baseUri, string relativeUri)
	    {
            if (SchemaResolver._trace.isActivated())
            {
                // This print has no newline; the println after resolution ends the same trace line
                // with the result.
                global::java.lang.System.@out.print(new global::java.lang.StringBuffer().append("ResolveUri(").append(baseUri).append(", ").append(relativeUri).append(")").ToString());
            }

            Uri uri = null;
            if (baseUri == null)
            {
                uri = new Uri(this._baseUri, relativeUri);
            }
            else
            {
                if(baseUri.Scheme == "file") 
                {
                    // AbsolutePath keeps percent escapes, so they are decoded before the existence
                    // check. Slashes become backslashes to match the install path entries.
                    string path = Uri.UnescapeDataString(new Uri(baseUri, relativeUri).AbsolutePath);
                    string newPath = getFileInConcatenation(path.Replace('/','\\'));
                    uri = new Uri(newPath);
                }
                else
                {
                    uri = new Uri(baseUri, relativeUri);
                }
            }
            if (SchemaResolver._trace.isActivated())
            {
                global::java.lang.System.@out.println(new global::java.lang.StringBuffer().append(" = ").append(uri).ToString());
            }
			return uri;
	    }
	    
	    /// <summary>
	    /// Example: the entries are X\a\win and Y\win, so the folder name taken from the first
	    /// entry is win. A missing path P\win\res\s.xsd keeps res\s.xsd, the part after the last
	    /// win. X\a\win\res\s.xsd and then Y\win\res\s.xsd are tried, and the first one that exists
	    /// is returned.
	    /// </summary>
	    public static string getFileInConcatenation(string path)
		{
			string foundPath = null;
			if (System.IO.File.Exists(path))
			{
				foundPath = path;
			}
			else
			{
				CATEnvironment env = null;
				CATSession session = CATSession.getCurrentSession();
				if (session != null)
				{
					env = session.getEnv();
				}
				else
				{
					env = CATServiceUtilities.getInstance().getCurrentEnvironment();
				}
				
				global::java.util.List classpathList = new global::java.util.ArrayList();
				string newPath = null;

				if (env != null)
				{
					classpathList = MainUtils.split(env.getValue("CATInstallPath",null) ,";");
					if (classpathList.size()>0)
					{
                        string CATInstallPath = (string)classpathList.get(0);
                        // If the first entry has no backslash, or its last folder name does not
                        // occur in the path, newPath stays null and the search ends in the
                        // exception below.
                        int idx = CATInstallPath.LastIndexOf("\\", StringComparison.Ordinal);
                        if (idx >= 0) 
                        {
                            string pre = CATInstallPath.Substring(1 + idx);
                            idx = path.LastIndexOf(pre, StringComparison.Ordinal);
                            if (idx >= 0)
                            {
                                newPath = path.Substring(1 + idx + pre.Length);
                            }
                        }
					}
				}
					
				if (newPath != null)
				{
					for(int i = 0, n = classpathList.size(); i < n; i++) {
						string classpath = (new global::java.lang.StringBuffer().append((string)classpathList.get(i)).append("\\").append(newPath).ToString());
						if (System.IO.File.Exists(classpath))
						{
							foundPath = classpath;
							break;
						}
					}
				}
			}

			if (foundPath == null)
			{
				throw new global::java.lang.IllegalStateException(new StringBuffer().append("Unable to find file ").append(path).ToString());
			}
			return foundPath;
		}
		
		[JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
		[JavaFlags(4227077)]
		public virtual new object MemberwiseClone()
		{
			ObjectImpl.clone(this);
			return base.MemberwiseClone();
		}
		
		[JavaFlags(4227073)]
		public override string ToString()
		{
			return ObjectImpl.jloToString(this);
		}
	}
}
