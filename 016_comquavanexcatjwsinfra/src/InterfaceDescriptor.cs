namespace com.quavanex.catjwsinfra
{
	using java.io;
	using java.lang;
	using java.util;
	using CATEnvironment = com.quavanex.catjsystem.catjsyenv.CATEnvironment;
	using CATSession = com.quavanex.catjsystem.CATSession;
	using CATTrace = com.quavanex.catjsystem.CATTrace;
	using FrontendException = com.quavanex.catjwsinfra.catjwsitools.frontend.FrontendException;
	using IFrontend = com.quavanex.catjwsinfra.catjwsitools.frontend.IFrontend;
	using MainUtils = com.quavanex.catjwsinfra.catjwsitools.frontend.MainUtils;
	using JavaFrontend = com.quavanex.catjwsinfra.catjwsitools.frontend.java.JavaFrontend;
	using JavaFrontendSpec = com.quavanex.catjwsinfra.catjwsitools.frontend.java.JavaFrontendSpec;
	using WSDLFrontend = com.quavanex.catjwsinfra.catjwsitools.frontend.wsdl.WSDLFrontend;
	using WSDLFrontendSpec = com.quavanex.catjwsinfra.catjwsitools.frontend.wsdl.WSDLFrontendSpec;
	using IInterface = com.quavanex.catjwsinfra.catjwsitools.model.IInterface;
	using IModel = com.quavanex.catjwsinfra.catjwsitools.model.IModel;

	/// <summary>
	/// <b>Note</b>: This class implements the interface with java class and includes a cache.
	/// Description of the interface descriptors that can be
	/// specified using an XML file with the extension <code>.xmlid</code>.
	/// 
	/// Note that the interface descriptor file has the same base name (name without
	/// extension) as the WSDL interface document for the interface described.
	/// 
	/// Example: The file CartWS.xmlid describes the service interface described by
	/// the file CartWS.wsdl.
	/// 
	/// Interface descriptors must all reside in the directory
	/// $CATIAV5HOME/resources/descriptors or $CATIAV5HOME/resources/descriptors/internal.
	/// 
	/// Below is a sample XML file for this descriptor.
	/// 
	/// <pre>
	/// &lt;interface>
	///     &lt;id>{service id}&lt;/id>
	///     &lt;javaInterface>{name}&lt;/javaInterface>
	///     &lt;cppInterface>{name}&lt;/cppInterface>
	/// &lt;/interface>
	/// </pre>
	/// 
	/// The <code>id</code> corresponds to the web service interface id. For WSDL
	/// interfaces, it corresponds to the namespace in which the WSDL document
	/// resides. While it is not mandatory, it is recommended that an UUID be used.
	/// See <a href="http://www.uddi.org">http://www.uddi.org</a> 
	/// 
	/// The <code>javaInterface</code> and <code>cppInterface</code> tags
	/// correspond respectively to the names of the Java and C++ interfaces
	/// associated.
	/// </summary>
	public partial class InterfaceDescriptor
	{
		/// <summary>
		/// Tag of the descriptor id.
		/// </summary>
		public const string ID_TAG = "id";

		/// <summary>
		/// Tag of the Java interface name.
		/// </summary>
		public const string JAVAINTERFACE_TAG = "javaInterface";

		/// <summary>
		/// Tag of the C++ interface name.
		/// </summary>
		public const string CPPINTERFACE_TAG = "cppInterface";

		/// <summary>
		/// Extension of the interface descriptor files.
		/// </summary>
		public const string XMLID_EXTENSION = ".xmlid";

		/// <summary>
		/// Extension of the WSDL interface documents.
		/// </summary>
		public const string WSDL_EXTENSION = ".wsdl";

		/// <summary>
		/// Trace object for this class.
		/// </summary>
		private static CATTrace trace = CATTrace.getTrace("WSInfra");

		/// <summary>
		/// Cache for interface descriptors indexed by their id.
		/// </summary>
		public static Map _idToDescriptor;

		/// <summary>
		/// Descriptor id.
		/// </summary>
		private string _id = null;

		/// <summary>
		/// Name of the Java interface.
		/// </summary>
		private string _javaInterface = null;

		/// <summary>
		/// Name of the C++ interface.
		/// </summary>
		private string _cppInterface = null;

		/// <summary>
		/// Descriptor path.
		/// </summary>
		private File _path = null;

		/// <summary>
		/// Wsdl interface document path.
		/// </summary>
		private File _wsdlPath = null;

		/// <summary>
		/// Component Interface
		/// </summary>
		private IInterface _interf = null;

		/// <summary>
		/// Class for the Java interface.
		/// </summary>
		private Class _class = null;

		/// <summary>
		/// <b>Role</b> description constructor
		/// </summary>
		public InterfaceDescriptor(string id, string javaInterface, string cppInterface, java.io.File path, java.io.File wsdlPath)
		{
			_id = id;
			_javaInterface = javaInterface;
			_cppInterface = cppInterface;
			_path = path;
			_wsdlPath = wsdlPath;
		}

		/// <summary>
		/// <b>Role</b>: Retrieves the descriptor associated to the given interface id.
		///  </summary>
		/// <returns> the interface descriptor. </returns>
		public static InterfaceDescriptor getDescriptor(string interfaceId)
		{
			// Read the deployed descriptors if not yet done
			if (_idToDescriptor == null)
			{
				// The map is filled once and cached for the process; descriptors deployed later
				// are not picked up.
				readDescriptors();
			}
			// Return the descriptor
			return (InterfaceDescriptor) _idToDescriptor.get(interfaceId);
		}

		/// <summary>
		/// <b>Role</b>: Browse *.xmlid descriptor and returned a map of id.</summary>
		/// <returns> a map of id. </returns>
		[global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
		public static Map readDescriptors()
		{
			// Read the deployed descriptors if not yet done
			if (_idToDescriptor == null)
			{
				// Output trace
				if (trace.isActivated())
				{
					trace.println("InterfaceDescriptor.readDescriptors()");
				}

				// Create the table
				Map descriptors = new HashMap();

				// Prefers the session environment and falls back to the service utilities when
				// there is no current session.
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

				// Browse CATInstallPath
				List installPath = MainUtils.split(env.getValue("CATInstallPath", null), File.pathSeparator);
				Map wsdlTable = new HashMap();

				// The first pass indexes WSDL files by the interface id computed from their
				// folders, so descriptors can be paired with them.
				for (int j = 0; j < installPath.size(); j++)
				{
				   File resourcesFile = new File( (string) installPath.get(j),"resources");
				   File wsdlDir = new File(resourcesFile,"wsdl");

				   if( wsdlDir.exists() && wsdlDir.isDirectory() && wsdlDir.canRead())
				   {
					 // Browse the WSDL
					 DirectoryIterator itWsdl = new DirectoryIterator(wsdlDir);

					 while (itWsdl.hasNextFile())
					 {
						 File wsdlFile = itWsdl.nextFile();

						 if (wsdlFile.getName().EndsWith(WSDL_EXTENSION))
						 {
							string interfaceID = getInterfaceId(wsdlFile);
							// For a duplicate id the first install path listed wins, since later
							// ones never replace it.
							if (!wsdlTable.containsKey(interfaceID))
							{
							   wsdlTable.put(interfaceID,wsdlFile);

							}
						 }
					 }

				   }
				}

				// For each install directory
				for (int i = 0; i < installPath.size(); i++)
				{
					// Get the current install path
					File resourcesFile = new File((string) installPath.get(i), "resources");
					File descriptorsFile = new File(resourcesFile, "descriptors");

					if (descriptorsFile.exists() && descriptorsFile.isDirectory() && descriptorsFile.canRead())
					{
						// Browse the descriptors
						DirectoryIterator it = new DirectoryIterator(descriptorsFile);

						while (it.hasNextFile())
						{
							File xmlidFile = it.nextFile();

							// Check its extension 
							if (xmlidFile.getName().EndsWith(XMLID_EXTENSION))
							{
								// The id comes from the file's folder names, not from the XML
								// content, and readDescriptor must report the same id.
								string id = getInterfaceId(xmlidFile);

								// Get the associated service route
								if (!descriptors.containsKey (id))
								{
								   // May be null when no WSDL exists for this id, which leaves the
								   // descriptor non-CAA.
								   java.io.File wsdlFile = (java.io.File)wsdlTable.get(id);

								   InterfaceDescriptor descriptor = readDescriptor(xmlidFile, wsdlFile);
								   // Descriptors that fail to load or whose declared id differs
								   // from the path-derived id are silently skipped.
								   if (descriptor != null && id.Equals(descriptor.getId()))
								   {
									   descriptors.put(id, descriptor);

									   if (trace.isActivated())
									   {
										   trace.println("Loaded: " + descriptor.getPath());
									   }
								   }
								}
							}
						}
					}
				}
				_idToDescriptor = descriptors;
			}

			// A copy is returned so callers cannot change the cache.
			return new HashMap(_idToDescriptor);
		}

		/// <summary>
		/// <b>Role</b>: retrieves the interface id represented by this descriptor.
		///  </summary>
		/// <returns> this descriptor id. </returns>
		public virtual string getId()
		{
			return _id;
		}

		/// <summary>
		/// <b>Role</b>: Returns <code>true</code> if an implementation has
		/// been provided using CAA design principles, <code>false</code>
		/// otherwise.
		///  </summary>
		/// <returns> true if the given implementation is a CAA implementation. </returns>
		public virtual bool isCaa()
		{
			// CAA means a WSDL was found and the descriptor does not sit under a
			// descriptors/internal folder.
			return _wsdlPath != null && _path.getPath().IndexOf("descriptors" + File.separator + "internal") == -1;
		}

		/// <summary>
		/// <b>Role</b>: Returns the name of the C++ interface for the represented by
		/// this descriptor. This is relevant only if this descriptor is an
		/// implementation. The name of the C++ interface should follow the CAA
		/// conventions.
		/// 
		/// </summary>
		/// <returns> name of the c++ interface. </returns>
		public virtual string getCppInterface()
		{
			return _cppInterface;
		}

		/// <summary>
		/// <b>Role</b>: Returns the name of the Java interface for the represented by
		/// this descriptor.
		///  </summary>
		/// <returns> name of the java interface. </returns>
		public virtual string getJavaInterface()
		{
			return _javaInterface;
		}

		/// <summary>
		/// <b>Role</b>: Load and returns the Java interface for the represented by
		/// this descriptor.
		/// 
		/// Usage of the Class.forName() method for finding the Java interface class.
		/// 
		/// @exception ConfigurationException if the class can't be found.
		/// </summary>
		/// <returns> java class of the interface. </returns>
		public virtual Class getJavaClass()
		{
			if (_class == null)
			{
				// Get the class name
				try
				{
					// Loaded lazily and cached; a failure is rethrown on every call because _class
					// stays null.
					_class = Class.forName(_javaInterface);
				}
				catch (ClassNotFoundException e)
				{
					throw new ConfigurationException("Unable to load interface " + _javaInterface, e);
				}
			}
    
			return _class;
		}

		/// <summary>
		/// <b>Role</b>: Returns the path for the descriptor.
		///  </summary>
		/// <returns> descriptor java.io.file. </returns>
		public virtual File getPath()
		{
			return _path;
		}

		/// <summary>
		/// <b>Role</b>: Load and returns the description of the interface as an
		/// interface object.
		///  </summary>
		/// <returns> the description of the interface. </returns>
		public virtual IInterface getInterface()
		{
			if (_interf == null)
			{
				IFrontend frontend = null;

				string[] args = null;

				try
				{
					// CAA interfaces are parsed from their WSDL file, the others from the Java
					// interface by name.
					if (isCaa())
					{
						frontend = new WSDLFrontend(new WSDLFrontendSpec());
						args = new string[]
							   {
									_wsdlPath.getAbsolutePath()
							   };
					}
					else
					{
						frontend = new JavaFrontend(new JavaFrontendSpec());
						Map options = new HashMap();
						options.put("-auto", "true");
						frontend.setOptions(options);
						args = new string[]
							   {
									_javaInterface
							   };
					}

					IModel model = frontend.parse(args);

					// Retrieve the first interface registered in the model
					Iterator interfaces = model.getInterfaces().iterator();

					if (!interfaces.hasNext())
					{
						throw new ConfigurationException("Invalid description for interface " + _javaInterface);
					}

					// Only the first interface in the model is kept; any others are ignored.
					_interf = (IInterface) interfaces.next();
				}
				catch (FrontendException e)
				{
					throw new ConfigurationException("Invalid description for interface " + _javaInterface, e);
				}
			}
     
			return _interf;
		}

		/// <summary>
		/// <b>Role</b>: Return interface id from interface document. </summary>
		/// <param name="file"> served interface file </param>
		/// <returns> interface identifier </returns>
		public static string getInterfaceId(java.io.File file)
		{
			StringBuffer interfaceId = new StringBuffer();

			// The id is built from the two enclosing folders, e.g. route/fw/Cart.wsdl gives
			// "urn:com:quavanex:route:fw:Cart".
			java.io.File frameworkDir = Utilities.getParentFile(file);
			java.io.File routeDir = Utilities.getParentFile(frameworkDir);

			interfaceId.append("urn:com:quavanex:");
			interfaceId.append(routeDir.getName());
			interfaceId.append(":");
			interfaceId.append(frameworkDir.getName());
			interfaceId.append(":");
			string fileName = file.getName();
			// The name must contain a '.', otherwise LastIndexOf gives -1 and Substring throws.
			interfaceId.append(fileName.Substring(0, fileName.LastIndexOf('.')));
    
			return interfaceId.ToString();
		}
	}
}
