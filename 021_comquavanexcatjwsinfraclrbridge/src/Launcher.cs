/*
 * Runs a managed executable inside the current application domain after preloading assemblies.
 * launch logs the arguments and treats the first one as a semicolon-separated list of directories.
 * It loads every DLL under each directory's code\clr folder into a table keyed by file name, then
 * executes the program with the full argument list. An AssemblyResolve handler answers later
 * lookups from that table by simple name.
 */
using System;
using System.IO;
using System.Text;
using System.Runtime.InteropServices;
using System.Security.Policy;
using System.Reflection;
using System.Collections;

namespace com.quavanex.catjwsinfra.clrbridge
{
	public class Launcher : ILauncher
	{
		public Launcher()
		{
		}
		
		public void launch( String exePath, String[] args )
		{
                    
                    // Append visibility args
                        StringBuilder sb = new StringBuilder();
                        if ( args != null )
                        {
                          for( int i=0; i<args.Length; i++ )
                          {
								if ( i>0 )
									sb.Append( ", " );
								sb.Append( args[ i ] );
                          }
						}

			Console.WriteLine("Launcher.launch("+exePath+", "+sb.ToString()+")");
			
			loadAllAssemblies(args != null && args.Length > 0 ? args[0] : null);


			// Exceptions from the executed program are written to the console and not rethrown.
			try{
		    	AppDomain.CurrentDomain.ExecuteAssembly( exePath, new Evidence( (Evidence)null ), args );
			}catch(Exception e){
				Console.WriteLine(e);
			}
		}

	    	public void loadAllAssemblies(String concatenation)
	    	{
			Console.WriteLine("loadAllAssemblies(" + concatenation + ")");

			if(concatenation != null)
			{
				String[] directoryArray = concatenation.Split(';');
				
				// Loop maps
				foreach( String mapPath in directoryArray )
				{
					// Load code/clr assemblies
		            		String codePath = mapPath + "\\code\\clr";
		            		if ( Directory.Exists( codePath ) )
		            		{
		            			foreach( String dllPath in Directory.GetFiles( codePath, "*.dll") )
		            			{
		            				FileInfo dllInfo = new FileInfo(dllPath);
		            				// The key is the file name without its .dll extension, which
		            				// is matched case-insensitively. Example:
		            				// map\code\clr\Foo.Bar.DLL gives Foo.Bar. A later file with
		            				// the same key in another directory is skipped, so the
		            				// directory listed first wins.
		            				String dllName = dllInfo.Name.Substring(0, dllInfo.Name.LastIndexOf(".dll", StringComparison.OrdinalIgnoreCase));
		            	
								if(!loadedAssemblies.ContainsKey(dllName))
								{
		            					Assembly assembly = Assembly.LoadFrom(dllPath);
    									loadedAssemblies.Add(dllName, assembly); 
									Console.Out.WriteLine("ODT Load assembly: "+dllPath);
								}
		            			}
		            		}		
				}
				}
			
			// Both handlers are added on every call, even when no directories were given, so
			// calling this twice registers them twice.
			AppDomain.CurrentDomain.AssemblyResolve += new ResolveEventHandler(onAssemblyResolve);
			AppDomain.CurrentDomain.AssemblyLoad += new AssemblyLoadEventHandler(onAssemblyLoad);
	    	}

	    	private Assembly onAssemblyResolve(System.Object sender, ResolveEventArgs e)
	    	{
			Console.Out.WriteLine("ODT AssemblyResolve "+e.Name);
			String assemblyName=e.Name;
			// Only the simple name before the first comma is used, so the rest of the display name
			// is ignored. Example: "Foo.Bar, Culture=neutral" looks up Foo.Bar. An unknown name
			// yields null, and resolution then fails as usual.
			int index=assemblyName.IndexOf(',');
			if (index != -1)
				assemblyName = assemblyName.Substring(0,index);	
			return (Assembly)loadedAssemblies[assemblyName];
	    	}

	    	private void onAssemblyLoad(System.Object sender, AssemblyLoadEventArgs e)
	    	{
			Console.Out.WriteLine("ODT AssemblyLoad "+e.LoadedAssembly.GetName());
	    	}

	    	System.Collections.Hashtable loadedAssemblies = new System.Collections.Hashtable();

	}
}
