/*
 * Builds an in-memory catalogue of installed products and the frameworks, options and workbenches
 * they use, by querying the native CATLMclr library with the install path. The constructor only
 * resolves that path and creates empty tables. init must run before any lookup returns data. It
 * reads three parallel product arrays and creates one CATLMProduct per name, marking each as
 * licensed and visible or not. Only after that does it read each product's related names and link
 * them to objects shared through four name-keyed hashtables. The get methods, getProductArray and
 * dump then read those tables.
 */
using System;
using System.Runtime.InteropServices;
using java.util;

namespace com.quavanex.catjsystem.catjsylm
{
    /// <summary>
    /// A database of all components installed in the CATIA core.
    /// To get an instance it is required:
    /// <pre>
    /// To init the internal MagiCAP structure.
    /// ComponentDB(string icPath, bool traceFlag);
    /// 
    /// To load the components.
    /// public void init(int[] licenseArray);
    /// 
    /// To dump the components.
    /// public void dump();
    /// 
    /// To clone ComponentDB.
    /// public object MemberwiseClone();
    /// 
    /// To print ComponentDB.
    /// public string ToString();
    /// 
    /// To get an Array of all generic components.
    /// public CATLMProduct[] getProductArray();
    /// 
    /// To get a component from its name.
    /// public CATLMProduct getProduct(string pName);
    /// public Framework getFramework(string pName);
    /// public Workbench getWorkbench(string pName);
    /// public Option getOption(string pName);
    /// </pre>
    /// </summary>
    public class ComponentDB
    {
        /// <summary>
        /// Bit flags for dump(int), which may be OR-ed together; DUMP_ALL is 1|2|4|8 and selects
        /// all four tables.
        /// </summary>
        public const int DUMP_PRODUCTS = 1;
        public const int DUMP_FRAMEWORKS = 2;
        public const int DUMP_OPTIONS = 4;
        public const int DUMP_WORKBENCHES = 8;
        public const int DUMP_ALL = 15;

        /// <summary>
        /// One or more directories joined by the platform path separator; each entry is split apart
        /// in isVisible and passed whole to every native call.
        /// </summary>
        private string icPath;

        /// <summary>
        /// True if we want to have stdout messages.
        /// </summary>
        private bool traceOn;

        /// <summary>
        /// Scratch array reused by init and by every load method, so each native call overwrites
        /// whatever the previous one stored.
        /// </summary>
        private string[] stringArray;
        /// <summary>
        /// Product descriptions, index-aligned with the names in stringArray and the ids in
        /// intArray during init.
        /// </summary>
        private string[] stringArray1;
        private int[] intArray;
        /// <summary>
        /// Product table keyed by product name; the loaders resolve prerequisite and authorizing
        /// names against it, so it must be complete before they run.
        /// </summary>
        private Hashtable products;
        private Hashtable frameworks;
        private Hashtable options;
        private Hashtable workbenches;
        /// <summary>
        /// Stays null until a readable PCFG.list is found; while null, isVisible treats every
        /// product as visible.
        /// </summary>
        private Hashtable visibleProducts;
        /// <summary>
        /// Set before the files are read, so the PCFG.list lookup happens at most once per
        /// instance, even if reading fails.
        /// </summary>
        private bool visiblePrdLoaded;

        /// <summary>
        /// A null or empty path is replaced with the path reported by the native _getICPath, so
        /// icPath is normally non-empty afterwards.
        /// </summary>
        public ComponentDB(string iicPath, bool traceFlag)
        {
            icPath = iicPath;
            if (icPath == null || "" == icPath)
                icPath = _getICPath();
            this.traceOn = true;
            products = new Hashtable();
            frameworks = new Hashtable();
            options = new Hashtable();
            workbenches = new Hashtable();
            visibleProducts = null;
            stringArray = null;
            intArray = null;
            visiblePrdLoaded = false;
        }
	
        //! Product Component 
        [DllImport("CATLMclr", CallingConvention=CallingConvention.Cdecl)]
        [return: MarshalAs(UnmanagedType.BStr)]
        private static extern string _getICPath();

        [DllImport("CATLMclr", CallingConvention=CallingConvention.Cdecl)]
        [return: MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_BSTR)]
        private static extern string[] _getProdDescription(string iICPath);

        [DllImport("CATLMclr", CallingConvention=CallingConvention.Cdecl)]
        [return: MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_BSTR)]
        private static extern string[] _getProdName(string iICPath);

        [DllImport("CATLMclr", CallingConvention=CallingConvention.Cdecl)]
        [return: MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_I4)]
        private static extern int[] _getProdId(string iICPath);

        //! Without history 
        [DllImport("CATLMclr", CallingConvention=CallingConvention.Cdecl)]
        [return: MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_BSTR)]
        private static extern string[] _loadPPrerequires(string iICPath, string iName);

        //! Without history 
        [DllImport("CATLMclr", CallingConvention=CallingConvention.Cdecl)]
        [return: MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_BSTR)]
        private static extern string[] _loadPAuthorizes(string iICPath, string iName);

        //! Without history 
        [DllImport("CATLMclr", CallingConvention=CallingConvention.Cdecl)]
        [return: MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_BSTR)]
        private static extern string[] _loadPFrameworks(string iICPath, string iName);

        //! Fw Authorization Levels 
        [DllImport("CATLMclr", CallingConvention=CallingConvention.Cdecl)]
        [return: MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_I4)]
        private static extern int[] _getFWAuthLevel(string iICPath, string iName);

        //! Without history 
        [DllImport("CATLMclr", CallingConvention=CallingConvention.Cdecl)]
        [return: MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_BSTR)]
        private static extern string[] _loadPOptions(string iICPath, string iName);

        //! Without history 
        [DllImport("CATLMclr", CallingConvention=CallingConvention.Cdecl)]
        [return: MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_BSTR)]
        private static extern string[] _loadPWorkbenches(string iICPath, string iName);

        [DllImport("CATLMclr", CallingConvention=CallingConvention.Cdecl)]
        private static extern void _unloadComponents();


        /// <summary>
        /// Resolves each prerequisite name through getProduct rather than creating a product. A
        /// name absent from the products table therefore becomes a null entry in the array. An
        /// empty list leaves the product's prerequisites unset, while a null result from the native
        /// call throws.
        /// </summary>
        private void loadPPrerequires(CATLMProduct p)
        {
            stringArray = _loadPPrerequires(icPath, p.getName());
            if (stringArray == null)
                throw new CATLMException("_loadPPrerequires " + p.getName());
            if (stringArray != null && stringArray.Length > 0)
            {
                Component[] a = new Component[stringArray.Length];
                for (int i = 0; i < stringArray.Length; i++)
                    a[i] = getProduct(stringArray[i]);
                p.setPrerequires(a);
            }
        }

        /// <summary>
        /// Same pattern as loadPPrerequires. Authorizing products come only from the existing
        /// products table, and unknown names yield null entries.
        /// </summary>
        private void loadPAuthorizes(CATLMProduct p)
        {
            stringArray = _loadPAuthorizes(icPath, p.getName());
            if (stringArray == null)
                throw new CATLMException("_loadPAuthorizes " + p.getName());
            if (stringArray != null && stringArray.Length > 0)
            {
                Component[] a = new Component[stringArray.Length];
                for (int i = 0; i < stringArray.Length; i++)
                    a[i] = getProduct(stringArray[i]);
                p.setAuthorizes(a);
            }
        }

        /// <summary>
        /// Fetches two parallel results for the product: framework names and their authorization
        /// levels. Either native call returning null throws. Frameworks go through addFramework, so
        /// every product listing the same name shares one Framework object. The level array is
        /// passed unchanged next to the framework array, and its length is not compared here.
        /// </summary>
        private void loadPFrameworks(CATLMProduct p)
        {
            stringArray = _loadPFrameworks(icPath, p.getName());
            if (stringArray == null)
                throw new CATLMException("_loadPFrameworks " + p.getName());
            int[] authLevel = _getFWAuthLevel(icPath, p.getName());
            if (authLevel == null)
                throw new CATLMException("_getFWAuthLevel " + p.getName());
            if (stringArray != null && stringArray.Length > 0)
            {
                Framework[] a = new Framework[stringArray.Length];
                for (int i = 0; i < stringArray.Length; i++)
                    a[i] = addFramework(stringArray[i]);
                p.setFrameworks(a, authLevel);
            }
        }

        /// <summary>
        /// Options are created on first mention by addOption and shared between products. A null
        /// native result throws, while an empty one leaves the product untouched.
        /// </summary>
        private void loadPOptions(CATLMProduct p)
        {
            stringArray = _loadPOptions(icPath, p.getName());
            if (stringArray == null)
                throw new CATLMException("_loadPOptions " + p.getName());
            if (stringArray != null && stringArray.Length > 0)
            {
                Component[] a = new Component[stringArray.Length];
                for (int i = 0; i < stringArray.Length; i++)
                    a[i] = addOption(stringArray[i]);
                p.setOptions(a);
            }
        }

        /// <summary>
        /// Workbenches are created or reused through addWorkbench, following the same null and
        /// empty rules as the other loaders.
        /// </summary>
        private void loadPWorkbenches(CATLMProduct p)
        {
            stringArray = _loadPWorkbenches(icPath, p.getName());
            if (stringArray == null)
                throw new CATLMException("_loadPWorkbenches " + p.getName());
            if (stringArray != null && stringArray.Length > 0)
            {
                Component[] a = new Component[stringArray.Length];
                for (int i = 0; i < stringArray.Length; i++)
                    a[i] = addWorkbench(stringArray[i]);
                p.setWorkbenches(a);
            }
        }

        /// <summary>
        /// Answers whether a product should be visible. InternalDS.prd is always visible, and an
        /// empty icPath makes everything visible. Otherwise each path entry is probed for a list
        /// file two directories up, under control/PCFG.list. Every non-empty line of every readable
        /// list is added to one shared set, and a product is visible if its name appears there. If
        /// no list was readable, visibleProducts stays null and the answer is true.
        /// </summary>
        private bool isVisible(string prdName)
        {
            if (string.CompareOrdinal(prdName, "InternalDS.prd") == 0)
                return true;
            if (icPath == null || icPath.Length == 0)
                return true;
            if (!visiblePrdLoaded)
            {
                visiblePrdLoaded = true;
                // For example, an icPath of A and B joined by the separator gives
                // A/../../control/PCFG.list and B/../../control/PCFG.list, with the platform file
                // separator.
                StringTokenizer tokens = new StringTokenizer(icPath, java.io.File.pathSeparator);
                while (tokens.hasMoreElements())
                {
                    string PCFG_name = tokens.nextToken() + java.io.File.separator + ".." +
                            java.io.File.separator + ".." + java.io.File.separator +
                            "control" + java.io.File.separator + "PCFG.list";
                    java.io.File FlistPrd = new java.io.File(PCFG_name);
                    if (FlistPrd.canRead())
                    {
                        if (visibleProducts == null)
                            visibleProducts = new Hashtable();
                        java.io.BufferedReader BuffFile;
                        string prdString;
                        try
                        {
                            // Lines are stored as read without trimming, so a name followed by
                            // trailing spaces will not match the product name.
                            BuffFile = new java.io.BufferedReader(new java.io.FileReader(FlistPrd));
                            prdString = BuffFile.readLine();
                            while (prdString != null)
                            {
                                if (prdString != null && prdString.Length > 0)
                                    visibleProducts.put(prdString, prdString);
                                prdString = BuffFile.readLine();
                            }
                        }
                        catch (java.io.FileNotFoundException)
                        {
                        }
                        catch (java.io.IOException)
                        {
                        }
                    }
                }
            }
            // Keys and values are the same string, so checking values with contains gives the same
            // answer as checking keys.
            if (visibleProducts != null && visibleProducts.contains(prdName))
                return true;
            if (visibleProducts == null)
                return true;
            return false;
        }
	
        /// <summary>
        /// This method loads components of the core.
        /// </summary>
        /// <param name="licenseArray"> an array of integers representing hardware keys requested.</param>
        public virtual void init(int[] licenseArray)
        {
            // This line prints unconditionally, while the later per-product lines go through
            // traceln.
            java.lang.System.@out.println("Loading components");

            // The three native arrays are treated as parallel: index i of each describes the same
            // product. A length mismatch aborts init before any product is added.
            stringArray1 = _getProdDescription(icPath);
            stringArray = _getProdName(icPath);
            intArray = _getProdId(icPath);

            if (stringArray1.Length != stringArray.Length || stringArray1.Length != intArray.Length)
                throw new CATLMException("_loadComponents ");

            // List of Product

            traceln("Got " + stringArray.Length + " products");
            for (int i = 0; i < stringArray.Length; i++)
            {
                traceln(stringArray[i] + " " + intArray[i]);
                // These two product names are skipped entirely. They get no table entry, and other
                // products that name them as prerequisites resolve to null.
                if (string.CompareOrdinal(stringArray[i], "Demo.prd") == 0 || string.CompareOrdinal(stringArray[i], "De1mo.prd") == 0)
                    continue;

                // The product id must be present in licenseArray. A null array makes every product
                // unlicensed, and binarySearch expects licenseArray sorted ascending.
                bool isLicensed = (licenseArray != null && binarySearch(licenseArray, intArray[i])) ? true : false;
                addProduct(stringArray[i], stringArray1[i], intArray[i], isLicensed, isVisible(stringArray[i]));
            }

            // Product List is complete, we can now load the rest

            Enumeration e = products.elements();
            while (e.hasMoreElements())
            {
                CATLMProduct p = (CATLMProduct)e.nextElement();
                // Call order matters only in that every product already exists. Frameworks,
                // options and workbenches are created on demand by their loaders.
                loadPPrerequires(p);
                loadPAuthorizes(p);
                loadPFrameworks(p);
                loadPOptions(p);
                loadPWorkbenches(p);
            }

            // Called once, after every loader's native calls have completed.
            _unloadComponents();

            // Runs after all relations are attached, so each product's authorizeBy sees its final
            // prerequisites, authorizations and components.
            DoAuthorizations();
        }

        /// <summary>
        /// Binary search over the half-open range [low, hight) of a table sorted ascending. For
        /// table {3,7,9} and value 8: middle 1 holds 7, which is less than 8, so low becomes 2.
        /// Middle 2 holds 9, so hight becomes 2 and the loop ends with false. An empty table
        /// returns false at once.
        /// </summary>
        private bool binarySearch(int[] table, int value)
        {
            int low = 0; 
            int hight = table.Length;

            while (low < hight) 
            {
                int middle = (low + hight) / 2;

                if (value > table[middle])
                    low = middle + 1;
                else if (value < table[middle])
                    hight = middle;
                else 
                    return true;
            }

            return false;
        }

        private void DoAuthorizations()
        {
            Enumeration e = products.elements();
            while (e.hasMoreElements())
            {
                CATLMProduct p = (CATLMProduct)e.nextElement();
                p.authorizeBy(p);
            }
        }

        /// <summary>
        /// Creates the product with its licensed and visible flags fixed at creation and stores it
        /// under its name. A later put with the same name would replace the earlier entry.
        /// </summary>
        private CATLMProduct addProduct(string iname, string idesc, int iid, bool isLicensed, bool isVisible)
        {
            if (products.contains(iname))
                throw new CATLMException("Duplicate product " + iname);
            CATLMProduct p = new CATLMProduct(iname, idesc, iid, isLicensed, isVisible);
            products.put(iname, p);
            return p;
        }

        /// <summary>
        /// Returns null when no product with that name was added, including before init.
        /// </summary>
        public virtual CATLMProduct getProduct(string iname)
        {
            return (CATLMProduct)products.get(iname);
        }

        /// <summary>
        /// Get-or-create: the first mention of a framework name creates it, and later mentions
        /// return the same instance. getFramework, by contrast, never creates.
        /// </summary>
        private Framework addFramework(string name)
        {
            Framework f = (Framework)frameworks.get(name);
            if (f == null)
            {
                f = new Framework(name);
                frameworks.put(name, f);
            }
            return f;
        }

        public virtual Framework getFramework(string name)
        {
            return (Framework)frameworks.get(name);
        }

        private Option addOption(string name)
        {
            Option o = (Option)options.get(name);
            if (o == null)
            {
                o = new Option(name);
                options.put(name, o);
            }
            return o;
        }

        public virtual Option getOption(string name)
        {
            return (Option)options.get(name);
        }

        private Workbench addWorkbench(string name)
        {
            Workbench w = (Workbench)workbenches.get(name);
            if (w == null)
            {
                w = new Workbench(name);
                workbenches.put(name, w);
            }
            return w;
        }
	
        public virtual Workbench getWorkbench(string name)
        {
            return (Workbench)workbenches.get(name);
        }

        public virtual void dump()
        {
            dump(DUMP_ALL);
        }

        /// <summary>
        /// Each set bit selects one table. For example, what = 5 (1|4) dumps products and options
        /// only, and 0 dumps nothing. Entries print in hashtable enumeration order.
        /// </summary>
        public virtual void dump(int what)
        {
            Enumeration e;
            if ((what & DUMP_PRODUCTS) > 0)
            {
                e = products.elements();
                while (e.hasMoreElements())
                    ((CATLMProduct)e.nextElement()).dump();
            }
            if ((what & DUMP_FRAMEWORKS) > 0)
            {
                e = frameworks.elements();
                while (e.hasMoreElements())
                    ((Framework)e.nextElement()).dump();
            }
            if ((what & DUMP_OPTIONS) > 0)
            {
                e = options.elements();
                while (e.hasMoreElements())
                    ((Option)e.nextElement()).dump();
            }
            if ((what & DUMP_WORKBENCHES) > 0)
            {
                e = workbenches.elements();
                while (e.hasMoreElements())
                    ((Workbench)e.nextElement()).dump();
            }
        }

        /// <summary>
        /// The array is sized from size() and filled from one enumeration, so its order follows the
        /// hashtable rather than insertion order. Before init it is empty.
        /// </summary>
        public virtual CATLMProduct[] getProductArray()
        {
            int s = products.size();
            CATLMProduct[] p = new CATLMProduct[s];
            Enumeration e = products.elements();
            for (int i = 0; i < p.Length; i++)
                p[i] = (CATLMProduct)e.nextElement();
            return p;
        }

        private void traceln(string what)
        {
            if (traceOn)
                java.lang.System.@out.println(what);
        }

        /// <summary>
        /// base.MemberwiseClone makes a shallow copy, so the clone shares the same hashtables and
        /// product objects as the original.
        /// </summary>
        public virtual object MemberwiseClone()
        {
            com.ms.vjsharp.lang.ObjectImpl.clone(this);
            return base.MemberwiseClone();
        }

        /// <summary>
        /// Delegates to the J# runtime's default Java-style object string.
        /// </summary>
        public override string ToString()
        {
            return com.ms.vjsharp.lang.ObjectImpl.jloToString(this);
        }
        
    }
}
