using com.quavanex.catjsystem.catjsyenv;
using com.ms.vjsharp.cor;
using com.ms.vjsharp.lang;
using System.ComponentModel;
using System;

namespace com.quavanex.catjsystem.catjsyodt
{
	
	/// <summary>
	/// CATOdtInitManager class. It is the Server component used to initialize
	/// ODT streamers. 
	/// <BR>
	/// <B><U>Role:</U></B>
	/// Every .XMLOdtInit file located in 
	/// resources/odtinit subdirectory of any product will be initialized by this manager. 
	/// To access this server, use <B>imodt</B> keyword as an argument passed to any ODT streamer.
	/// Example : Running LocalOdt with imodt = "RUN_MODEL;RUN_QUERIES"
	/// <BR>
	/// </summary>
	public partial class CATOdtInitManager:CATServer
	{
		private const System.String EXTENSION = ".XMLOdtInit";
		private java.util.Hashtable _odtInitServices;
		private const System.String SUBDIR = "resources/odtinit";
		
		
		/// <summary>
		/// Used
		/// <p>Initialize ODT Manager: search all available Services.</p>
		/// </summary>
		public override void  init(CATEnvironment iEnv)
		{
			// Without CATInstallPath nothing is registered, and every later initOdt call only
			// prints a warning.
			System.String catInstallPath = iEnv.getValue("CATInstallPath", null);
			if (catInstallPath == null)
			{
				java.lang.System.err.println("CATOdtInitManager: Parameter " + "CATInstallPath" + " not set in environment, init failed.");
				return ;
			}
			
			System.String[] files = CATUtilities.searchFileNames(catInstallPath, SUBDIR, EXTENSION);
			for (int i = 0; i < files.Length; i++)
			{
				CATOdtInitDef def = new CATOdtInitDef(this, files[i], iEnv);
				// Services are keyed by the names searchFileNames returns; if two names are the
				// same, the later definition replaces the earlier one.
				_odtInitServices.put(files[i], def);
			}
		}
		
		
		/// <summary>
		/// Used
		/// <p>Initialize a Service identified by its name.</p>
		/// </summary>
		/// <param name="iName">name of service</param>
		/// <param name="iSupport">support to use</param>
		public virtual void  initOdt(System.String iName, CATIOdtSupport iSupport)
		{
			CATOdtInitDef def = (CATOdtInitDef) _odtInitServices.get(iName);
			if (def == null)
			{
				// An unknown name is only warned about; no exception reaches the caller.
				iSupport.printTrace("WARNING: No ODT Init service named [" + iName + "] (check file " + SUBDIR + "/" + iName + EXTENSION + ")");
			}
			else
			{
				CATIOdtInitService instance = def.getInstance();
				// A CATOdtInitDef that failed to load still sits in the table, so what happens
				// here depends on getInstance.
				instance.init(iName, iSupport);
			}
		}
		
		
		/// <summary>
		/// Used
		/// <p>Return string array of all known ODT Init services.</p>
		/// </summary>
		/// <returns> the array of ODT Init services.</returns>
		public virtual System.String[] getInitServiceNames()
		{
			// The array is sized from the table before its keys are enumerated, so the table must
			// not change in between; the order is that of the Hashtable, not sorted.
			System.String[] names = new System.String[_odtInitServices.size()];
			java.util.Enumeration e = _odtInitServices.keys();
			
			for (int i = 0; i < names.Length; i++)
				names[i] = (System.String) e.nextElement();
			return names;
		}
		
		/// <summary>
		/// Used
		/// <p>Return description of the init service.</p>
		/// </summary>
		/// <param name="iName">name of service</param>
		/// <returns> the description of service.</returns>
		public virtual System.String getInitServiceDescription(System.String iName)
		{
			CATOdtInitDef def = (CATOdtInitDef) _odtInitServices.get(iName);
			if (def != null)
				return def.getDescription();
			return null;
		}
		
		/// <summary>
		/// Constructor - Creates an ODT Init Manager.
		/// </summary>
		public CATOdtInitManager():base()
		{
			_odtInitServices = new java.util.Hashtable();
		}
		
		[JavaFlags(33)]
		
		[InnerAttribute]
		public partial class CATOdtInitDef
		{
			public CATOdtInitDef(CATOdtInitManager iManager, System.String iName, CATEnvironment iEnv)
			{
				this._manager = iManager;
				if (iManager == null)
				{
					ObjectImpl.getClass(iManager);
				}
				// Every failure path sets _loaded to true while _className stays null, which marks
				// the definition as finished but unusable.
				_description = null;
				_className = null;
				_loaded = false;
				_instance = null;
				_name = iName;
				// The file is found again from the bare service name as SUBDIR/name.XMLOdtInit, so
				// the names stored by the manager must be given without the directory or the
				// extension.
				java.io.File descriptionFile = CATUtilities.searchFile(iEnv.getValue("CATInstallPath", null), SUBDIR + "/" + iName + EXTENSION);
				if (descriptionFile == null)
				{
					// descriptionFile is null on this path, so the message always ends in "null" and
					// not the name that was searched for.
					java.lang.System.@out.println("Could not find ODT Init description file : " + descriptionFile);
					_loaded = true;
					return ;
				}
				
				CATXMLNode node = CATXMLNode.createNode(descriptionFile);
				if (node == null)
				{
					java.lang.System.@out.println("Failed to parse ODT Init description file : " + descriptionFile);
					_loaded = true;
					return ;
				}
				_description = node.getAttr("Description", null);
				_className = node.getAttr("Class", null);
				if (_className == null)
				{
					java.lang.System.@out.println("Invalid ODT Init description file : " + descriptionFile);
					_loaded = true;
				}
			}
			
			private System.String _name;
			private System.String _description;
			private System.String _className;
			private bool _loaded;
			private CATIOdtInitService _instance;
			
			public virtual System.String getName()
			{
				return _name;
			}
			
			public virtual System.String getDescription()
			{
				return _description;
			}

			[JavaFlags(4227077)]
			[JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
			public virtual System.Object MemberwiseClone()
			{
				ObjectImpl.clone(this);
				return base.MemberwiseClone();
			}
			
			[JavaFlags(4227073)]
			public override System.String ToString()
			{
				return ObjectImpl.jloToString(this);
			}
			
			[EditorBrowsable(EditorBrowsableState.Never)]
			[JavaFlags(32770)]
			private CATOdtInitManager _manager;
		}
		
		[JavaFlags(4227077)]
		[JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
		public override System.Object MemberwiseClone()
		{
			ObjectImpl.clone(this);
			return base.MemberwiseClone();
		}
		
		[JavaFlags(4227073)]
		public override System.String ToString()
		{
			return ObjectImpl.jloToString(this);
		}
	}
}
