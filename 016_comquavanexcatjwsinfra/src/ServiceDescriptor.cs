namespace com.quavanex.catjwsinfra {
    using System;
    using System.Runtime.CompilerServices;
    using java.io;
    using java.util;
    using com.quavanex.catjsystem;
    using com.quavanex.catjwsinfra.catjwsitools.frontend;

    /// <summary>
    /// Describes a CAA service implementation.
    /// </summary>
    public partial class ServiceDescriptor {
        // File extension
        private const String EXTENSION = ".xmlsd";

        // Logger
        private static CATTrace trace = global::com.quavanex.catjsystem.CATTrace.getTrace(typeof(ServiceDescriptor));

        // Map of IDs to services
        public static Map _idToDescriptorMap;
        /// <summary>
        /// This entry sits outside the loaded map; getDescriptorById only falls back to it after a
        /// miss in the map.
        /// </summary>
        public static ServiceDescriptor _serviceDirectory;

        // Service ID
        private String _id;
        // Implemented interface
        private InterfaceDescriptor _itf;
        // Service description
        private String _description;
        // Language
        private Language _language;
        // Implementation.
        private String _implementation;
        // Java class
        private java.lang.Class _class;
        // Path to the C++ application hosting the C++ implementation of the service.
        private String _cppApplication;
        // Pool size
        private int _poolSize;
        // Client side only service  ? 
        private bool _runsOnClient;
        // Keep track of implemented category
        private Hashtable _categories;
        // Path to this descriptor
        private java.io.File _path;

        // XML tags
        /// <summary>
        /// Tag name for the descriptor id.
        /// </summary>
        public const String ID_TAG = "id";
        /// <summary>
        /// Tag name for the implemented interface.
        /// </summary>
        public const String INTERFACEID_TAG = "interfaceId";
        /// <summary>
        /// Tag name for the implementation.
        /// </summary>
        public const String IMPLEMENTATION_TAG = "implementation";
        /// <summary>
        /// Tag name for the service description.
        /// </summary>
        public const String DESCRIPTION_TAG = "description";
        /// <summary>
        /// Tag name for the language.
        /// </summary>
        public const String LANGUAGE_TAG = "language";
        /// <summary>
        /// Tag name for the C++ component implementing the service.
        /// </summary>
        public const String CPPAPPLICATION_TAG = "cppApplication";
        /// <summary>
        /// Tag name for the pool size.
        /// </summary>
        public const String POOLSIZE_TAG = "poolSize";
        /// <summary>
        /// Tag name for the desktop indication.
        /// </summary>
        public const String RUNSONCLIENT_TAG = "runsOnClient";
        /// <summary>
        /// Tag name for the categories element.
        /// </summary>
        public const String CATEGORIES_TAG = "categories";
        /// <summary>
        /// Tag name for the category element.
        /// </summary>
        public const String CATEGORY_TAG = "category";
        /// <summary>
        /// Tag name for the category id element.
        /// </summary>
        public const String CATEGORYID_TAG = "categoryId";
        /// <summary>
        /// Tag name for the category value element.
        /// </summary>
        public const String CATEGORYVALUE_TAG = "categoryValue";

        /// <summary>
        /// Constructor of ServiceDescriptor
        /// </summary>
        /// <param name="id">Service ID.</param>
        /// <param name="itf">Implemented interface.</param>
        /// <param name="description">Service description.</param>
        /// <param name="implementation">Service Implementation.</param>
        /// <param name="language">Implemented language.</param>
        /// <param name="cppApplication">C++ application hosting the C++ implementation of the service.</param>
        /// <param name="poolSize">Pool size.</param>
        /// <param name="runsOnClient">Client side only service ?</param>
        /// <param name="categories">Implemented service categories.</param>
        /// <param name="path">Path to this descriptor.</param>
        public ServiceDescriptor(String id, InterfaceDescriptor itf, String description, String implementation, Language language, String cppApplication, int poolSize, bool runsOnClient, Hashtable categories, java.io.File path) {
            _id = id;
            _itf = itf;
            _description = description;
            _implementation = implementation;
            _language = language;
            _cppApplication = cppApplication;
            _poolSize = poolSize;
            _runsOnClient = runsOnClient;
            _categories = categories;
            _path = path;
        }

        /// <summary>
        /// Gets the descriptor associated to a given service ID.
        /// </summary>
        /// <param name="id">Service ID.</param>
        /// <returns>Descriptor associated to the service ID or null if not found.</returns>
        [MethodImpl(MethodImplOptions.Synchronized)]
        public static ServiceDescriptor getDescriptorById(String id) {
            // The first lookup triggers the load. This method and readDescriptors are synchronised,
            // so only one thread loads and others wait for the full map.
            if (_idToDescriptorMap == null) {
                readDescriptors();
            }
            // A null id is passed to the map as is, and a HashMap accepts it and returns null for
            // a missing key.
            ServiceDescriptor descriptor = (ServiceDescriptor) _idToDescriptorMap.get(id);
            if (descriptor != null) {
                return descriptor;
            }
            else {
                if (_serviceDirectory == null) {
                    return null;
                }
                else {
                    // A directory set through setServiceDirectory must have a non-null id, or this
                    // comparison throws.
                    if (_serviceDirectory.getId().Equals(id)) {
                        return _serviceDirectory;
                    }
                    else
                        return null;
                }
            }
        }

        /// <summary>
        /// Loads XML descriptors.
        /// </summary>
        /// <returns>A Map instance containing all loaded descriptors mapped to their IDs.</returns>
        [MethodImpl(MethodImplOptions.Synchronized)]
        public static Map readDescriptors () {
            // The files are read only once per process, and a later call just returns a copy of
            // the cached map.
            if (_idToDescriptorMap == null) {
                if (trace.isActivated()) {
                    trace.println("ServiceDescriptor.readDescriptors()");
                }
                // The map is assigned before it is filled, so only a direct reader of the field
                // can see it partly loaded.
                _idToDescriptorMap = new java.util.HashMap();
                    
                com.quavanex.catjsystem.catjsyenv.CATEnvironment env = null;
                // The environment of the current session is preferred, and the process-wide
                // environment is used only when no session exists.
                CATSession session = CATSession.getCurrentSession();
                if (session!=null)
                    env = session.getEnv();
                else
                    env = CATServiceUtilities.getInstance().getCurrentEnvironment();


                // Gets paths in which to look for descriptors 
                List path = MainUtils.split(env.getValue("CATInstallPath", null), java.io.File.pathSeparator);
                // Set of loaded descriptor file names
                // this will prevent duplication of services 
                Set descriptorFileNames = new HashSet();

                // Loop on each path
                for (int i = 0; i < path.size(); i++) {
                    // Each entry is searched as <entry>/resources/descriptors and then as
                    // <entry>/resources/descriptors/internal. Earlier paths win on both file name
                    // and id.
                    java.io.File rootDir = new java.io.File((String) path.get(i), "resources");                    
                    // Gets descriptors from resources/descriptors
                    java.io.File descriptorDir = new java.io.File(rootDir, "descriptors");
                    if (descriptorDir.exists() && descriptorDir.isDirectory() && descriptorDir.canRead()) {
                        // Browse files 
                        DirectoryIterator iterator = new DirectoryIterator(descriptorDir);
                        while (iterator.hasNextFile()) {
                            java.io.File file = iterator.nextFile();
                            String name = file.getName();
                            // The extension check is ordinal, so it is case-sensitive: "a.XMLSD"
                            // is skipped.
                            if (file.getName().EndsWith(EXTENSION, StringComparison.Ordinal) && !descriptorFileNames.contains(name)) {
                                ServiceDescriptor descriptor = readDescriptor(file);
                                if (descriptor != null ) {
                                    String serviceId = descriptor.getId();
                                    // The first descriptor seen for an id wins, and later ones are
                                    // dropped without any trace.
                                    if (!_idToDescriptorMap.containsKey(serviceId)) {
                                        _idToDescriptorMap.put(serviceId,descriptor);
                                        descriptorFileNames.add(name);
                                        if (trace.isActivated()) {
                                            trace.println("Loaded: "+descriptor.getPath());
                                        }
                                    }
                                }
                            }
                        }
                    }
                    
                    // The files here are internal; isCaa returns false for them because their path
                    // contains this folder.
                    descriptorDir = new java.io.File(rootDir, 
                        "descriptors" + java.io.File.separator + "internal");
                    if (descriptorDir.exists() && descriptorDir.isDirectory() && descriptorDir.canRead()) {
                        // Browse files 
                        DirectoryIterator iterator = new DirectoryIterator(descriptorDir);
                        while (iterator.hasNextFile()) {
                            java.io.File file = iterator.nextFile();
                            String name = file.getName();
                            if (file.getName().EndsWith(EXTENSION, StringComparison.Ordinal) && !descriptorFileNames.contains(name)) {
                                ServiceDescriptor descriptor = readDescriptor(file);
                                if (descriptor != null ) {
                                    String serviceId = descriptor.getId();
                                    if (!_idToDescriptorMap.containsKey(serviceId)) {
                                        _idToDescriptorMap.put(serviceId,descriptor);
                                        descriptorFileNames.add(name);
                                        if (trace.isActivated()) {
                                            trace.println("Loaded: "+descriptor.getPath());
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }
            // The caller gets a copy, so changes to it never reach the cache.
            return new HashMap(_idToDescriptorMap);
        }

        /// <summary>
        /// Gets the service ID.
        /// </summary>
        /// <returns>The service ID.</returns>
        public virtual String getId() {
            return _id;
        }

        /// <summary>
        /// Gets the implemented interface.
        /// </summary>
        /// <returns>The implemented interface.</returns>
        public virtual InterfaceDescriptor getInterfaceDescriptor() {
            return _itf;
        }

        /// <summary>
        /// Gets the service description.
        /// </summary>
        /// <returns>The service description.</returns>
        public virtual String getDescription() {
            return _description;
        }

        /// <summary>
        /// Gets the implementation language.
        /// </summary>
        /// <returns>The implementation language.</returns>
        public virtual Language getLanguage() {
            return _language;
        }

        /// <summary>
        /// Gets the C++ application that contains the implementation.
        /// </summary>
        /// <returns>The C++ application that contains the implementation.
        /// or <code>null</code> if this descriptor is not related to a C++
        /// implementation.</returns>
        public virtual String getCppApplication() {
            return _cppApplication;
        }


        /// <summary>
        /// Gets the service implementation.
        /// </summary>
        /// <returns>The service implementation.</returns>
        public virtual String getImplementation() {
            return _implementation;
        }

        /// <summary>
        /// Gets the service implementation Java class.
        /// </summary>
        /// <returns>The service implementation Java Class.</returns>
        /// <exception cref="ConfigurationException">
            /// Thrown if the java class cannot be found.
        /// </exception>
        public virtual java.lang.Class getJavaClass() {
            // The class is loaded lazily and then cached. A failed load is not cached, so every
            // call after a failure retries it.
            if (null == _class) {
                try {
                    _class = java.lang.Class.forName(_implementation);
                }
                catch (java.lang.ClassNotFoundException e) {
                    throw new ConfigurationException("Unable to load implementation " + _implementation, e);
                }
            }
            return _class;
        }

        /// <summary>
        /// Gets the categories.
        /// </summary>
        /// <returns>The categories.</returns>
        public virtual Hashtable getCategories() {
            return _categories;
        }

        /// <summary>
        /// Gets the path of this descriptor.
        /// </summary>
        /// <returns>The path of this descriptor.</returns>
        public virtual java.io.File getPath() {
            return _path;
        }

        /// <summary>
        /// Gets the pool size. If this attribute is not set then the service won't be pooled.
        /// </summary>
        /// <returns>The pool size or <code>-1</code> if unpooled.</returns>
        public virtual int getPoolSize() {
            // By the documented contract, -1 means unpooled.
            return _poolSize;
        }

        /// <summary>
        /// Checks if the implementation must run on the client side.
        /// </summary>
        /// <returns>True if the service must run on the client side.</returns>
        public virtual bool runsOnClient() {
            return _runsOnClient;
        }

        /// <summary>
        /// Gets whether service is a CAA service.
        /// </summary>
        /// <returns>True if the service is a CAA service.</returns>
        public virtual bool isCaa() {
            // The test is an ordinal substring match on the full path, so any path with
            // "descriptors<sep>internal" in it counts as non-CAA.
            return _path.getPath().IndexOf("descriptors" + java.io.File.separator + "internal", StringComparison.Ordinal)==-1? true: false;
        }

        /// <summary>
        /// Sets the default service directory.
        /// </summary>
        /// <param name="serviceDirectory">The service directory.</param>
        public static void setServiceDirectory(ServiceDescriptor serviceDirectory) {
            // There is no null check here, and passing null turns off the fallback in
            // getDescriptorById.
            _serviceDirectory = serviceDirectory;
        }

        /// <summary>
        /// The class Language designates the different kinds of languages
        /// a service can be implemented with.
        /// </summary>
        public class Language : java.lang.Comparable {
            // Keep track of unique instances of Language
            /// <summary>
            /// Represents a service implemented with C++ language.
            /// </summary>
            public static readonly Language CPP_LANGUAGE = new Language("cpp");
            /// <summary>
            /// Represents a service implemented with Java language.
            /// </summary>
            public static readonly Language JAVA_LANGUAGE = new Language("java");
            /// <summary>
            /// Represents a service implemented with COM language.
            /// </summary>
            public static readonly Language COM_LANGUAGE = new Language("com");

            // Name of this language
            private String _name;
            /// <summary>
            /// Constructor of a Language object.
            /// </summary>
            /// <param name="name">The name of the language.</param>
            private Language(String name) {
                // The constructor is private, so only the three static instances exist. Equals
                // still compares by name, which keeps it consistent with GetHashCode.
                _name = name;
            }

            /// <summary>
            /// Gets the name of the language.
            /// </summary>
            /// <returns>The language name.</returns>
            public virtual String getName() {
                return _name;
            }

            /// <summary>
            /// Indicates whether some object is "equal to" this one.
            /// </summary>
            /// <param name="object">The object with which to compare.</param>
            /// <returns>If this object is the same as the obj argument; False otherwise.</returns>
            public override bool Equals(Object @object) {
                if (@object is Language) {
                    return _name.Equals(((Language) @object)._name);
                }
                return false;
            }
            /// <summary>
            /// Returns a hash code value for the object. 
            /// </summary>
            /// <returns>The hash code of the language.</returns>
            public override int GetHashCode() {
                return _name.GetHashCode();
            }

            /// <summary>
            /// Compares two Languages for order.
            /// Returns a negative integer, zero, or a positive integer as the 
            /// first Language is less than, equal to, or greater than the 
            /// specified object. 
            /// </summary>
            /// <param name="o">The Language to be compared.</param>
            /// <returns>A negative integer, zero, or a positive integer as this
            /// Language is less than, equal to, or greater than the 
            /// specified object.</returns>
            public virtual int compareTo(Object o) {
                // Passing a value that is not a Language throws InvalidCastException, and passing
                // null throws on getName.
                Language other = (Language) o;
                return String.CompareOrdinal(this.getName(), other.getName());
            }
        }
    }
}
