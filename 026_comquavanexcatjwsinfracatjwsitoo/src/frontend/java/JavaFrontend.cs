namespace com.quavanex.catjwsinfra.catjwsitools.frontend.java
{
    using System;
    using System.Collections;
    using System.IO;
    using javax.xml.@namespace;

    using com.quavanex.catjwsinfra.catjwsitools.frontend.java.parser;
    using com.quavanex.catjwsinfra.catjwsitools.frontend.javadoc.parser;
    using com.quavanex.catjwsinfra.catjwsitools.frontend.modelimpl;
    using com.quavanex.catjwsinfra.catjwsitools.model;
    using com.quavanex.catjwsinfra.catjwsitype;

	/// <summary>
	///  This class is responsible for creating the model for web service data types
    /// by parsing the Java classes created from the data type definition IDL.
	/// </summary>
	public class JavaFrontend : FrontendBase
	{
        /// <summary>
        /// Factory class to create model elements.
        /// </summary>
        public JavaFactory _factory;

        /// <summary>
        /// URLS for URLClassLoader
        /// </summary>
        public global::java.util.List _urls;

        /// <summary>
        /// Directories in which the source code of the classes can be found
        /// </summary>
        public global::java.util.Set _srcDirs;

        /// <summary>
        /// Java source parser. This is used to determine the framework/module in which the inteface is implemented.
        /// </summary>
        public ParserModel _javaParser;
        
        /// <summary>
        /// Javadoc parser to parse javadoc comments into a model.
        /// </summary>
        public static CommentModel _commentParser = new CommentModel();

        /// <summary>
        /// Mapping between java classes of holders and the ParserResult of the corresponding source.
        ///                              (Class -> ParserResult)
        /// </summary>
        public global::java.util.Map _holderToParsedHolder;

        /// <summary>
        /// When this option is true, replace all information coming from the java code with automatically
        /// generated values for the interfaces, methods and their parameters so that the model can be
        /// hand edited with minimal changes in case of multiple exceptions.
        /// </summary>
        public bool _auto;


        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="spec">Frontend specifications</param>
        public JavaFrontend(FrontendSpec spec) : base(spec)
		{
		    this._urls = new global::java.util.ArrayList();
            this._srcDirs = new global::java.util.HashSet();
		    this._holderToParsedHolder = new global::java.util.HashMap();
        }

		/// <summary>
        /// Parses the specified inputs and creates a web service model from those inputs. The inputs must be
        /// fully qualified JAVA classes.
        /// </summary>
		/// <param name="inputs"> Inputs to the frontend.</param>
		/// <returns> JAVA web service model.</returns>
        /// <exception cref="FrontendException"> </exception>
		public override IModel parse(string[] inputs)
		{
            // In auto mode no source parser is created, so later steps fall back to
            // "framework"/"module" and generated parameter names, and no comments are read.
            if (!this._auto)
                this._javaParser = new ParserModel(this._srcDirs);

            // The factory is built after the parser so that it receives the parser instance, or
            // null in auto mode.
            this._factory = new JavaFactory (_javaParser, _commentParser, _srcDirs);
		    global::java.lang.ClassLoader loader = global::java.lang.Class.FromType(this.GetType()).getClassLoader();

			// With no -url option the loader that loaded this class is kept, and inputs must be
			// reachable from it.
			if (this._urls.size() > 0)
			{
			    try
			    {
                    //If a URL was specified we must create a URLClassLoader with those URL and the parent classloader.
				    global::java.lang.Class cloader =  global::java.lang.Class.forName("java.net.URLClassLoader");
				    global::java.lang.reflect.Constructor c = cloader.getConstructor(new global::java.lang.Class[] {global::java.lang.Class.FromType(typeof(global::java.net.URL))});
                    // The array has exactly size() elements, so toArray fills it and returns it
                    // typed as URL[], which the URLClassLoader constructor expects.
                    Object urlArray = this._urls.toArray(new global::java.net.URL[this._urls.size()]);
				    loader = (global::java.lang.ClassLoader) c.newInstance(new Object[]{urlArray});
			    }
			    catch (System.Exception ex)
			    {
				    // A failure to build the URL loader is only printed; loading then continues
				    // with the default loader.
				    global::java.lang.Throwable t = (ex is global::java.lang.Throwable) ? (global::java.lang.Throwable)ex : new global::java.lang.Throwable(ex.Message);
				    t.printStackTrace();
			    }
			}

            global::java.util.Map nameToInterfaceMap = new global::java.util.HashMap();
            for (int i = 0; i < inputs.Length; i++)
			{
			    try
			    {
                    // A null loader means the bootstrap loader, so Class.forName is used instead.
                    global::java.lang.Class klass = (loader == null) ? global::java.lang.Class.forName(inputs[i]) : loader.loadClass(inputs[i]);
                    if (klass.isInterface())
                    {
                        IInterface itf = this.processInterface(klass);
                        // Keyed by class name, so an interface listed twice in the inputs ends up
                        // once in the model.
                        nameToInterfaceMap.put(klass.getName(), itf);
                    }
                    else
                    {
                        // Thrown inside the try but not caught there, since only
                        // ClassNotFoundException is handled; the first bad input ends the whole
                        // parse.
                        throw new FrontendException("JavaFrontend error: The class " + inputs[i] + " is not an interface");
                    }
			    }
			    catch (global::java.lang.ClassNotFoundException cnfe)
			    {
			        throw new FrontendException("JavaFrontend error: Unable to find class " + inputs[i], cnfe);
			    }
			}

            QName qname = new QName("Default model"); //Temporary name
            return this._factory.createModel(qname, null, null, new global::java.util.HashSet(nameToInterfaceMap.values()));
		}

		/// <summary>
        /// Reads the options of this frontend from the map of command line options
        /// and stores their values.
        /// </summary>
        /// <param name="options">Map containing the command line options and their value</param>
        /// <exception cref="FrontendException"> </exception>
		public override void setOptions(global::java.util.Map options)
		{
            global::java.util.Iterator it = options.entrySet().iterator();
			while (it.hasNext())
			{
                global::java.util.Map.Entry @mapEntry = (global::java.util.Map.Entry) it.next();
                // Keys are cast to string, so a non-string key throws a cast exception.
                Object key = ((string) mapEntry.getKey());

				if (((string)key).Equals("-url"))
				{
                    global::java.util.List urls;
				    // A single value arrives as a string and repeated values as a list; both are
				    // normalised to a list.
				    if (mapEntry.getValue() is string)
				    {
                        //We must store a list of URLs
                        urls = new global::java.util.ArrayList();
                        urls.add(mapEntry.getValue());
				    }
				    else
				    {
                        urls = (global::java.util.List) mapEntry.getValue();
				    }

                    for (int i = 0, count = urls.size(); i < count; i++)
				    {
				        try
				        {
				            // URLs accumulate across calls; nothing clears the list.
				            this._urls.add(new global::java.net.URL((string) urls.get(i)));
				        }
				        catch (global::java.net.MalformedURLException first)
				        {
				            throw new FrontendException("JavaFrontend error: Malformed URL " + urls.get(i), first);
				        }
				    }
				}
                else if (((string)key).Equals("-src"))
                {
                    global::java.util.List srcDirs;
                    if (mapEntry.getValue() is string)
                    {
                        //We must store a list of source directories
                        srcDirs = new global::java.util.ArrayList();
                        srcDirs.add(mapEntry.getValue());
                    }
                    else
                    {
                        srcDirs = (global::java.util.List) mapEntry.getValue();
                    }
                    // Source directories accumulate too; duplicates collapse because the target is
                    // a set.
                    MainUtils.addAll(this._srcDirs, srcDirs);
                }
                else if (((string)key).Equals("-auto"))
                {
                    try
                    {
                        // Boolean.valueOf gives false for any text other than "true" ignoring
                        // case, so only a non-string value reaches the catch.
                        this._auto = global::java.lang.Boolean.valueOf((string)mapEntry.getValue()).booleanValue();
                    }
                    catch (System.Exception first)
                    {
                        global::java.lang.Throwable cause =
                            (first is global::java.lang.Throwable) ? (global::java.lang.Throwable)first : new global::java.lang.Throwable(first.Message);
                        throw new FrontendException("JavaFrontend error: Invalid " + "-auto" + " value:" + mapEntry.getValue(), cause);
                    }
                }
			}
		}

        /// <summary>
        /// Processes an interface found in input and returns a corresponding IInterface.
        /// </summary>
        /// <param name="klass">Interface to process.</param>
        /// <returns>IInterface corresponding to input interface</returns>
        /// <exception cref="FrontendException"> </exception>
        public virtual IInterface processInterface(global::java.lang.Class klass)
        {
            string name = klass.getName();

            // Only the PUBLIC bit is tested; other modifiers are ignored.
            if ((klass.getModifiers() & global::java.lang.reflect.Modifier.PUBLIC) == 0)
            {
                throw new FrontendException("JavaFrontend error: The " + name + " interface is not public");
            }
            
            //Note: This will be overridden by the location computed from the source code for this interface found in the java frontend.
            string fwName = "framework";
            string moduleName = "module";
            string localName = MainUtils.getLocalName(name);

            //Find the location of the file in which this interface comes from.
            ParserResult interfaceSrc = null;
            // A null parser means auto mode; interfaceSrc then stays null and every source-derived
            // value keeps its default.
            if (_javaParser != null)
            {
                interfaceSrc = _javaParser.parseClass(name);
                // A file outside any recognised layout gives null framework and module names.
                string[] location = getV5Location(interfaceSrc.getFile());
                fwName = location[0];
                moduleName = location[1];
            }

            QName qname = new QName(Namespaces.getWsdlNamespace(fwName, moduleName, localName), localName);

            //Build the parameter IN,OUT and INOUT sets.
            global::java.util.Set paramIN = new global::java.util.TreeSet();
            paramIN.add(IParameter.Direction.IN);

            global::java.util.Set paramOUT = new global::java.util.TreeSet();
            paramOUT.add(IParameter.Direction.OUT);

            global::java.util.Set paramINOUT = new global::java.util.TreeSet();
            paramINOUT.add(IParameter.Direction.IN);
            paramINOUT.add(IParameter.Direction.OUT);
            
            //Build the list of IMethods
            global::java.lang.reflect.Method[] methods = klass.getMethods();
            global::java.util.List mlist = new global::java.util.ArrayList(methods.Length);
            // Methods are walked from last to first, so mlist holds them in the reverse of
            // getMethods order, which reflection does not fix.
            for (int i = methods.Length-1; i >= 0; i--)
            {
                //Check for checked exceptions.
                global::java.util.List le = new global::java.util.ArrayList();
                global::java.lang.Class[] ex = methods[i].getExceptionTypes();
                if (ex != null)
                {
                    for (int k = 0; k < ex.Length; k++)
                        le.add(ex[k]);
                }

                //Make sure there is at least the CATServiceException.
                if ((le.size() == 0) || (!le.get(0).Equals(global::java.lang.Class.FromType(typeof(CATServiceException)))))
                {
                    throw new FrontendException("The " + methods[i] + " method has an unexpected throws clause: " + le);
                }

                string mdescription = null;
                global::java.util.Map pdescription = null;
                global::java.util.Map replica = null;
                global::java.util.List comments = null;

                //Retrieve data from comments if available (might not if class is in protected)
                if (interfaceSrc != null)
                {
                    // Comments are looked up by the method's full reflection signature, so the
                    // parser must key them the same way.
                    string commentMethod = interfaceSrc.getComment(methods[i].ToString());
                    if (commentMethod != null)
                    {
                        CommentResult result = _commentParser.parseComment(commentMethod);
                        mdescription = result.getDescription();
                        pdescription = result.getParametersDescription();
                        replica = result.getReplicas();
                        comments = result.getOtherComments();
                    }
                }

                global::java.lang.Class[] cl = methods[i].getParameterTypes();
                global::java.util.List paramlist = new global::java.util.ArrayList(cl.Length);

                global::java.util.List paramNames = null;

                //Extract the parameter names from the source
                if (this._javaParser != null)
                    paramNames = interfaceSrc.getParameterNames(methods[i].ToString());
                else //Otherwise create a list of automatically generated parameter names.
                {
                    paramNames = new global::java.util.ArrayList();
                    // Generated names are zero-based: a two-argument method gets param0 and
                    // param1.
                    for (int k = 0; k < cl.Length; k++)
                        paramNames.add("param" + k);
                }
                
                //Should never happen as methods are overloaded
                if ((paramNames == null) || (paramNames.size() != cl.Length))
                {
                    throw new FrontendException("The compiled version of the method " + methods[i] + " differs from the source version in " + interfaceSrc.getFile());
                }

                //Create parameters
                for (int k = 0; k < cl.Length; k++)
                {
                    // Any Holder subtype becomes an in-out parameter; every other type is input
                    // only.
                    global::java.util.Set pdir = (global::java.lang.Class.FromType(typeof(Holder)).isAssignableFrom(cl[k])) ? paramINOUT : paramIN;
                    string pname = (string) paramNames.get(k);
	
                    //Compute the type qname:
                    //
                    //1) If there where names defined in the javadoc comments, use them
                    //2) Attempt to derive the type name from the java type.
                    QName qt = (replica != null && replica.containsKey(pname)) ? (QName) replica.get(pname) : JavaFactory.getExternalName(cl[k]);
                    
                    IType type = this._factory.createType(qt);
                    string pdesc = (pdescription == null) ? null : (string) pdescription.get(pname);
                    IParameter p = this._factory.createParameter(type, pdesc, null, new QName(pname), pdir);
    
                    //We must go load the class and read the IDL.
                    if (pdir == paramINOUT)
                    {
                        string fw = "framework";
                        string mname = "module";
                        if (this._javaParser != null)
                        {
                            //Verify if we have already seen this type.
                            ParserResult holder = (ParserResult) this._holderToParsedHolder.get(cl[k]);
                            if (holder == null)
                            {
                                holder = this._javaParser.parseClass(cl[k].getName());
                                this._holderToParsedHolder.put(cl[k], holder);
                            }

                            string[] location = getV5Location(holder.getFile());
                            fw = location[0];
                            mname = location[1];
                        }
                        // Holders carry their Java class and location so later stages can find
                        // their definition.
                        p.addExtension("java.type", new JavaType(cl[k].getName(), "null", p));
                        p.addExtension("java.v5location", new V5LocationInfo(fw, mname, p));
                    } //if holder.
    
                    paramlist.add(p);
                } //for paramName
    
                //Handle the return types
                IParameter @return;
                // A void return gives no return parameter.
                if ((methods[i].getReturnType() == null) || (methods[i].getReturnType().Equals(global::java.lang.Void.TYPE)))
                    @return = null;
                else
                {
                    // The doc comment can override the return type through the reserved key
                    // "return"; the return parameter is always named "retval".
                    QName qt = (replica != null && replica.containsKey("return")) ? (QName) replica.get("return") : JavaFactory.getExternalName(methods[i].getReturnType());
                    
                    IType type = this._factory.createType(qt);
                    string pdesc = (pdescription == null) ? null : (string) pdescription.get("return");
                    @return = this._factory.createParameter(type, pdesc, null, new QName("retval"), paramOUT);
                }
                //Now create the method object
                IMethod m = this._factory.createMethod(new QName(methods[i].getName()), mdescription, comments, paramlist, @return, "", IMethod.Style.DOCUMENT);
                mlist.add(m);
            } //for methods
    
            string description = null;
            global::java.util.List otherComments = null;
            // -1 and null remain when no class comment is found.
            int level = IModelElement_Fields.CAA_INTERNAL;
            GUID iid = null;

            //Retrieve data from comments if available (might not if class is in protected)
            if (interfaceSrc != null)
            {
                string commentClass = interfaceSrc.getComment((klass.getName()));
                if (commentClass != null)
                {
                    CommentResult result = _commentParser.parseComment(commentClass);
                    description = result.getDescription();
                    otherComments = result.getOtherComments();
                    level = result.getCaaLevel();
                    iid = result.getIid();
                }
            }

            IInterface itf = this._factory.createInterface(qname, description, otherComments, mlist, level);
            itf.addExtension("java.type", new JavaType(name, "null", itf, iid));
            itf.addExtension("java.v5location", new V5LocationInfo(fwName, moduleName, itf));
            return itf;
        }
  
        /// <summary>
        /// Returns the name of
        /// - the Framework
        /// - the Module
        /// in which the input interface
        /// is implemented.
        /// 
        /// The value of the returned array is:
        /// - result[0] framework name
        /// - result[1] module name
        /// </summary>
        /// <param name="file">Source file of the interface</param>
        /// <returns>Framework and module names</returns>
         /// <exception cref="FrontendException"> </exception>
        public static string[] getV5Location(global::java.io.File file)
        {
            // Both entries stay null unless a known directory pattern is found.
            string[] result = new string[2];
            global::java.util.List tokens = new global::java.util.ArrayList();
            global::java.util.StringTokenizer st = new global::java.util.StringTokenizer(file.getAbsolutePath(), global::java.io.File.separator);
            while (st.hasMoreTokens())
                tokens.add(st.nextToken());

            // The walk goes from the deepest directory upward and stops at index 1, so a
            // tokens.get(i-1) always exists and the match nearest the file wins.
            for (int i = tokens.size()-1; i > 0; i--)
            {
                string token = (string) tokens.get(i);
                if (token.Equals("ProtectedInterfaces") || (token.Equals("PublicInterfaces")))
                {
                    // For example .../MyFw/PublicInterfaces/I.java gives {"MyFw",
                    // "PublicInterfaces"}.
                    result[0] = (string) tokens.get(i-1);
                    result[1] = token;
                    break;
                }
                else if (token.Equals("src")) //Class implementation.
                {
                    //If it is an mj class, in the user exit component, the name of the module is the work directory.
                    string prevtoken = (string) tokens.get(i-1);
                    // For example .../MyFw/Mod.mj/src/X.java gives {"MyFw", "Mod"}; i > 1 keeps
                    // tokens.get(i-2) in range.
                    if (prevtoken.EndsWith(".mj") && (i > 1))
                    {
                        result[0] = (string) tokens.get(i-2);
                        result[1] = prevtoken.Substring(0, prevtoken.LastIndexOf(".mj"));
                        break;
                    }

                }
            }
            // result is never null here, so this exception is never thrown.
            if (result == null)
                throw new FrontendException("JavaFrontend error: Unable to compute the framework of file " + file);
            return result;
        }
	} //class JavaFrontend
} //namespace
