/*
 * Builds the frontend type model for Java classes. The constructor seeds a cache with built-in
 * primitive, string, date, untyped replica and one-dimensional array types, each keyed by the
 * qualified name derived from its Java type name. On a cache miss, createType makes a replica type
 * for names in the replica URN namespace and loads its xsd through findXsd. Any other name is
 * loaded as a Java class by reflection and becomes an array or bean structure type, with recursion
 * for element and property types. getExternalName and getInternalName convert between Java class
 * names and qualified names; the latter gives the bracket form Class.forName needs for arrays.
 */
using System;
using System.Collections;
using System.ComponentModel;
using QName = javax.xml.@namespace.QName;
using Throwable = global::java.lang.Throwable;
using Class = global::java.lang.Class;
using ClassNotFoundException = global::java.lang.ClassNotFoundException;
using NoSuchMethodException = global::java.lang.NoSuchMethodException;
using StringBuffer = global::java.lang.StringBuffer;
using Integer = global::java.lang.Integer;
using File = global::java.io.File;
using Set = global::java.util.Set;
using HashSet = global::java.util.HashSet;
using Map = global::java.util.Map;
using ArrayList = global::java.util.ArrayList;
using Iterator = global::java.util.Iterator;
using Replica = com.quavanex.catjsystem.catjsyreplica.Replica;
using CATEnvironment = com.quavanex.catjsystem.catjsyenv.CATEnvironment;
using CommentResult = com.quavanex.catjwsinfra.catjwsitools.frontend.javadoc.parser.CommentResult;
using CommentModel = com.quavanex.catjwsinfra.catjwsitools.frontend.javadoc.parser.CommentModel;
using ParserResult = com.quavanex.catjwsinfra.catjwsitools.frontend.java.parser.ParserResult;
using ParserModel = com.quavanex.catjwsinfra.catjwsitools.frontend.java.parser.ParserModel;
using JavaFrontend = com.quavanex.catjwsinfra.catjwsitools.frontend.java.JavaFrontend;
using FrontendException = com.quavanex.catjwsinfra.catjwsitools.frontend.FrontendException;
using GUID = com.quavanex.catjwsinfra.catjwsitools.frontend.modelimpl.GUID;
using ReplicaType = com.quavanex.catjwsinfra.catjwsitools.frontend.modelimpl.ReplicaType;
using ArrayType = com.quavanex.catjwsinfra.catjwsitools.frontend.modelimpl.ArrayType;
using JavaType = com.quavanex.catjwsinfra.catjwsitools.frontend.modelimpl.JavaType;
using FactoryBase = com.quavanex.catjwsinfra.catjwsitools.frontend.modelimpl.FactoryBase;
using TypeBase = com.quavanex.catjwsinfra.catjwsitools.frontend.modelimpl.TypeBase;
using StructureType = com.quavanex.catjwsinfra.catjwsitools.frontend.modelimpl.StructureType;
using IReplicaType = com.quavanex.catjwsinfra.catjwsitools.model.IReplicaType;
using IType = com.quavanex.catjwsinfra.catjwsitools.model.IType;
using IArrayType = com.quavanex.catjwsinfra.catjwsitools.model.IArrayType;
using IType_Fields = com.quavanex.catjwsinfra.catjwsitools.model.IType_Fields;
using IArrayType_Fields = com.quavanex.catjwsinfra.catjwsitools.model.IArrayType_Fields;
using IReplicaType_Fields = com.quavanex.catjwsinfra.catjwsitools.model.IReplicaType_Fields;
using IModelElement = com.quavanex.catjwsinfra.catjwsitools.model.IModelElement;
using IField = com.quavanex.catjwsinfra.catjwsitools.model.IField;
using Namespaces = com.quavanex.catjwsinfra.catjwsitools.model.Namespaces;
namespace com.quavanex.catjwsinfra.catjwsitools.frontend.java
{
	/**
	 * Factory parsing Java classes and creating the corresponding Java frontend model
	 */
	[com.ms.vjsharp.cor.JavaFlags(32)]
	[com.ms.vjsharp.cor.JavaInterfaces("1;com/quavanex/catjwsinfra/catjwsitools/frontend/IFactory;")]
	public class JavaFactory : FactoryBase, IFactory
	{
		/**
		 * Returns the external qualified name of a Java class
		 * @param klass Input Java class
		 * @return External name
		 */
		[com.ms.vjsharp.cor.JavaFlags(8)]
		public static QName getExternalName(Class klass)
		{
			// Array case
			if (klass.isArray())
			{
				// Recursing on the component type adds one "[]" per dimension in the innermost
				// component's namespace, so int[][] gets the local part "int[][]".
				QName type = getExternalName(klass.getComponentType());
				return new QName(type.getNamespaceURI(), type.getLocalPart()+"[]");
			}
			// Other cases
			return MainUtils.typeNameToQName(klass.getName());
		}

		/// <summary>
		/// Turns a qualified name back into a Java class name. Names without brackets come back
		/// unchanged, while array names are rewritten into the JVM descriptor form that
		/// Class.forName accepts.
		/// </summary>
		[com.ms.vjsharp.cor.JavaFlags(8)]
		public static String getInternalName(QName qname)
		{
			// The result uses source notation, such as "int[][]" or "a.B[]", which is why brackets
			// are searched for below.
			String s = MainUtils.QNametoTypeName(qname);
			// No array case ==> return the Java name
			int p = (s).IndexOf("[");
			// Non-array names, including every primitive and bean name, need no descriptor form.
			if (p == -1) return s;

			// now add the [ prefix
			int n = (s.Length - p) / 2;
			// Each "[]" pair is two characters, so the dimension count is half the suffix length:
			// for "int[][]" p is 3 and the length is 7, giving n = 2.
			char[] brackets = new char[n];
			for (int i=0; i<brackets.Length; i++ )
				brackets[i]='[';

			// Retrieve the array type
			String asType = s.Substring(0, p);
			// Primitive element types become one letter with no "L" prefix or ";" suffix. So
			// "int[][]" becomes "[[I", while "java.lang.String[]" becomes "[Ljava.lang.String;".
			bool bNative = _nativeTypes.containsKey(asType);
			if (bNative)
				asType = (String)_nativeTypes.get(asType);
			StringBuffer buf = new StringBuffer();
			buf.append(new String(brackets));
			if(!bNative) buf.append("L");
			buf.append(asType);
			if(!bNative) buf.append(";");
			// Return the array type
			return buf.ToString();
		}

		/// <summary>
		/// Static lookup built once at class load, then only read by getInternalName.
		/// </summary>
		private static global::java.util.Map _nativeTypes = nativeTypes();

		/// <summary>Java primitive names and their letters in array class names (int[] is "[I").</summary>
		private static global::java.util.Map nativeTypes()
		{
			global::java.util.Map map = new global::java.util.HashMap();
			// Flat list read two at a time as name then letter, so it must keep an even length.
			string[] pairs = { "boolean", "Z", "byte", "B", "char", "C", "short", "S", "int", "I", "long", "J", "float", "F", "double", "D" };
			for (int i = 0; i < pairs.Length; i += 2)
				map.put(pairs[i], pairs[i + 1]);
			return map;
		}

		/**
		 * Constructor
		 * @param javaParser Java source parser
		 * @param commentParser Javadoc comment parser
		 * @param srcDirs Source directories used to locate xsd files
		 * @throw frontend.FrontendException if an error occurs
		 */
		[com.ms.vjsharp.cor.JavaFlags(0)]
		[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjwsinfra/catjwsitools/frontend/FrontendException;")]
		public JavaFactory(com.quavanex.catjwsinfra.catjwsitools.frontend.java.parser.ParserModel javaParser, com.quavanex.catjwsinfra.catjwsitools.frontend.javadoc.parser.CommentModel commentParser, global::java.util.Set srcDirs)
		{
			// Cache of every resolved type keyed by QName; createType consults and fills it after
			// these built-ins are added.
			_types = new global::java.util.HashMap();

			// Initialize fundamental types
			IType q = new TypeBase(IType_Fields.BOOLEAN_QNAME, "element type for the booleanArrayType complexType.", null);
			// Each built-in gets a "java.type" extension holding the Java type name and its
			// default value literal. It is stored under the QName derived from the Java name
			// rather than under its own schema QName.
			q.addExtension("java.type", new JavaType("boolean", "false", q));
			_types.put(MainUtils.typeNameToQName("boolean"), q);

			// Byte is built with the single-argument constructor, so it carries no description,
			// unlike the other built-ins.
			IType b = new TypeBase(IType_Fields.BYTE_QNAME);
			b.addExtension("java.type", new JavaType("byte", "(byte)0", b));
			_types.put(MainUtils.typeNameToQName("byte"), b);

			IType s = new TypeBase(IType_Fields.SHORT_QNAME, "element type for the shortArrayType complexType.", null);
			s.addExtension("java.type", new JavaType("short", "(short)0", s));
			_types.put(MainUtils.typeNameToQName("short"), s);

			IType i = new TypeBase(IType_Fields.INT_QNAME, "element type for the intArrayType complexType.", null);
			i.addExtension("java.type", new JavaType("int", "0", i));
			_types.put(MainUtils.typeNameToQName("int"), i);

			IType l = new TypeBase(IType_Fields.LONG_QNAME, "element type for the longArrayType complexType.", null);
			l.addExtension("java.type", new JavaType("long", "0", l));
			_types.put(MainUtils.typeNameToQName("long"), l);

			IType f = new TypeBase(IType_Fields.FLOAT_QNAME, "element type for the floatArrayType complexType.", null);
			f.addExtension("java.type", new JavaType("float", "0.0f", f));
			_types.put(MainUtils.typeNameToQName("float"), f);

			IType d = new TypeBase(IType_Fields.DOUBLE_QNAME, "element type for the doubleArrayType complexType.", null);
			d.addExtension("java.type", new JavaType("double", "0.0", d));
			_types.put(MainUtils.typeNameToQName("double"), d);

			IType st = new TypeBase(IType_Fields.STRING_QNAME, "element type for the stringArrayType complexType.", null);
			st.addExtension("java.type", new JavaType("java.lang.String", "null", st));
			_types.put(MainUtils.typeNameToQName("java.lang.String"), st);

			IType dt = new TypeBase(IType_Fields.DATETYPE_QNAME, "element type for the dateTimeArrayType complexType.", null);
			dt.addExtension("java.type", new JavaType("java.util.GregorianCalendar", "null", dt));
			_types.put(MainUtils.typeNameToQName("java.util.GregorianCalendar"), dt);

			// Initialize special type
			IReplicaType sz = new ReplicaType(IReplicaType_Fields.UNTYPED_QNAME, null, null);
			// This untyped entry is what a plain Replica class name resolves to; named replica
			// types are created on demand in createType.
			sz.addExtension("java.type", new JavaType("com.quavanex.catjsystem.catjsyreplica.Replica", "null", sz));
			_types.put(MainUtils.typeNameToQName("com.quavanex.catjsystem.catjsyreplica.Replica"), sz);

			// Initialize array type

			global::java.util.List dims = new global::java.util.ArrayList();
			// One unbounded dimension, expressed as int.MaxValue. This same list instance is
			// shared by all nine built-in array types below.
			dims.add(new Integer(int.MaxValue));

			// Each array type wraps the element type created above and gets an item element name
			// and description; the byte array passes null for both.
			IArrayType q_array = new ArrayType(IArrayType_Fields.BOOLEANARRAY_QNAME, dims, q, "booleanItem", "Defines an array of boolean complexType for V5 web services.");
			q_array.addExtension("java.type", new JavaType("boolean[]", "null", q_array));
			_types.put(MainUtils.typeNameToQName("boolean[]"), q_array);

			IArrayType b_array = new ArrayType(IArrayType_Fields.BYTEARRAY_QNAME, dims, b, null, null);
			b_array.addExtension("java.type", new JavaType("byte[]", "null", b_array));
			_types.put(MainUtils.typeNameToQName("byte[]"), b_array);

			IArrayType s_array = new ArrayType(IArrayType_Fields.SHORTARRAY_QNAME, dims, s, "shortItem", "Defines an array of short complexType for V5 web services.");
			s_array.addExtension("java.type", new JavaType("short[]", "null", s_array));
			_types.put(MainUtils.typeNameToQName("short[]"), s_array);

			IArrayType i_array = new ArrayType(IArrayType_Fields.INTARRAY_QNAME, dims, i, "intItem", "Defines an array of int complexType for V5 web services.");
			i_array.addExtension("java.type", new JavaType("int[]", "null", i_array));
			_types.put(MainUtils.typeNameToQName("int[]"), i_array);

			IArrayType l_array = new ArrayType(IArrayType_Fields.LONGARRAY_QNAME, dims, l, "longItem", "Defines an array of long complexType for V5 web services.");
			l_array.addExtension("java.type", new JavaType("long[]", "null", l_array));
			_types.put(MainUtils.typeNameToQName("long[]"), l_array);

			IArrayType f_array = new ArrayType(IArrayType_Fields.FLOATARRAY_QNAME, dims, f, "floatItem", "Defines an array of float complexType for V5 web services.");
			f_array.addExtension("java.type", new JavaType("float[]", "null", f_array));
			_types.put(MainUtils.typeNameToQName("float[]"), f_array);

			IArrayType d_array = new ArrayType(IArrayType_Fields.DOUBLEARRAY_QNAME, dims, d, "doubleItem", "Defines an array of double complexType for V5 web services.");
			d_array.addExtension("java.type", new JavaType("double[]", "null", d_array));
			_types.put(MainUtils.typeNameToQName("double[]"), d_array);

			IArrayType st_array = new ArrayType(IArrayType_Fields.STRINGARRAY_QNAME, dims, st, "stringItem", "Defines an array of string complexType for V5 web services.");
			st_array.addExtension("java.type", new JavaType("java.lang.String[]", "null", st_array));
			_types.put(MainUtils.typeNameToQName("java.lang.String[]"), st_array);

			IArrayType dt_array = new ArrayType(IArrayType_Fields.DATETIMEARRAY_QNAME, dims, dt, "dateTimeItem", "Defines an array of dateTime complexType for V5 web services.");
			dt_array.addExtension("java.type", new JavaType("java.util.GregorianCalendar[]", "null", dt_array));
			_types.put(MainUtils.typeNameToQName("java.util.GregorianCalendar[]"), dt_array);

			// _javaParser may be null, in which case createType skips source parsing and uses the
			// "framework" module. The comment parser is only used on the parsing path.
			_javaParser = javaParser;
			_commentParser = commentParser;

			// Directories to search
			_srcDirs = srcDirs;
		}

		/**
		 * Reuturn a type corresponding to the given name
		 * @param QName typeName Name of the type
		 * @return type
		 * @exception FrontendException if the type can't be resolved
		 */
		[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjwsinfra/catjwsitools/frontend/FrontendException;")]
		public virtual IType createType(QName typeName)
		{
			// A null name is rejected before the cache lookup.
			if (typeName == null)
				throw new FrontendException("Invalid type name");

			// Cached types are returned directly. The cast means every cache entry must derive
			// from TypeBase.
			TypeBase type = (TypeBase)_types.get(typeName);

			if (type == null)
			{
				String uri = typeName.getNamespaceURI();
				// Names in the replica URN namespace never load a Java class; they become a
				// ReplicaType bound to the Replica Java class.
				if (uri.StartsWith("urn:com:quavanex:plmdataset"))
				{
					// external replica type
					// we can't get back the internal one now
					type = new ReplicaType(typeName, null, null);
					type.addExtension("java.type", new JavaType("com.quavanex.catjsystem.catjsyreplica.Replica", "null", type));

					// add the replica declaration
					if (((ReplicaType)type).getCaaLevel() >= 0)
					{
						// caa level ok for the scan process

						// extract filename from URI
						int p = uri.LastIndexOf(':');
						if (p != -1) // it should not occured since the previous check of uris
						{
							// The xsd file name is the last colon-separated segment of the URI
							// plus ".xsd": a URI ending in ":Parts" looks for "Parts.xsd".
							String filename = uri.Substring(p + 1);
							if (filename.Length > 0)
							{
								filename += ".xsd";

								// find the xsd filename
								File xsd = findXsd(filename);
								// Each failure below only prints a warning, and the type is still
								// cached and returned, with no replica attached.
								if (xsd != null)
								{
									Replica replica = Replica.readFromXmlFile(xsd.getAbsolutePath());
									if (replica != null)
									{
										// A parsed replica is attached only when its name equals
										// the requested local part.
										if (typeName == null || !typeName.getLocalPart().Equals(replica.getName()))
											MainUtils.trace.println("WARNING: Invalid Replica name:" + typeName.getLocalPart() + " in replica file:" + xsd.getAbsolutePath());
										else
											((ReplicaType)type).setReplica(replica);
									}
									else
										MainUtils.trace.println("WARNING: Unable to parse Replica xsd:" + xsd.getAbsolutePath());
								}
								else
									MainUtils.trace.println("WARNING: Unable to find Replica xsd:" + filename);
							}
							else
								MainUtils.trace.println("WARNING: Unable to create Replica type:" + typeName);
						}
						else
							MainUtils.trace.println("WARNING: Invalid replica URI:" + uri + " for type:" + typeName);
					}

					// The type is cached even when the xsd lookup failed, so the search and its
					// warnings happen once per name.
					_types.put(typeName, type);
				}
				else
				{
					Class klass = null;

					try
					{
					    // getInternalName supplies the descriptor form needed for arrays. A
					    // missing class is reported as a FrontendException that keeps the cause.
					    klass = Class.forName(getInternalName(typeName));
					}
					catch (ClassNotFoundException ex)
					{
						throw new FrontendException("Unable to find class "+typeName, ex);
					}

					// A Holder subclass is not cached itself. It resolves to the type of its
					// getValue return value, so a holder whose getValue returns int yields the
					// cached int type.
					if(Class.FromType(typeof(com.quavanex.catjwsinfra.catjwsitype.Holder)).isAssignableFrom(klass))
					{
						global::java.lang.reflect.Method m = null;
						try
						{
							m = klass.getMethod("getValue", new Class[0]);
						}
						catch (NoSuchMethodException ex)
						{
							throw new FrontendException("The "+klass+" holder class is invalid", ex);
						}
						return createType(getExternalName(m.getReturnType()));
					}
					// Arrays outside the built-ins are measured by peeling component types until a
					// non-array class remains. Each level adds one unbounded dimension.
					if(klass.isArray())
					{
						global::java.util.List dims = new global::java.util.ArrayList();
						Class indarr = klass;
						for(; indarr.isArray(); indarr = indarr.getComponentType())
								dims.add(new Integer(int.MaxValue));
						QName elmtTypeName = MainUtils.typeNameToQName(indarr.getName());
						StringBuffer buf = new StringBuffer();
						buf.append(elmtTypeName.getLocalPart());
						// The name is the element local part, plus "Array" once per dimension,
						// plus "Type". A two-dimensional array of a class whose local part is
						// "Foo" becomes "FooArrayArrayType".
						for(int k = 0, n = dims.size(); k < n; ++k)
							buf.append("Array");
						buf.append("Type");
						String moduleName = "framework";
						ParserResult elementResult = null;
						if(_javaParser != null)
						{
							// The module of the innermost element class's source file picks the
							// xsd namespace of the array type.
							elementResult = _javaParser.parseClass(indarr.getName());
							String[] location = JavaFrontend.getV5Location(elementResult.getFile());
							moduleName = location[0];
						}
						QName typeArrayName = new QName(Namespaces.getXsdNamespace(moduleName), buf.ToString());
						ArrayType arrayType = new ArrayType(typeArrayName, dims, "Item");
						arrayType.addExtension("java.type", new JavaType(MainUtils.QNametoTypeName(typeName), "null", arrayType));
						// The array is registered before its element type is resolved, so an
						// element class that refers back to this array finds the cache entry
						// instead of recursing again.
						_types.put(typeName, arrayType);
						// The element type is the innermost component, not one level down; the
						// dims list alone records the depth.
						IType elmtType = createType(elmtTypeName);
						arrayType.setElementType(elmtType);
						type = arrayType;
					}
					else
					{
						try
						{
							// A bean must have a public no-argument constructor, since
							// getConstructor only finds public constructors.
							klass.getConstructor(new Class[]{});
						}
						catch (NoSuchMethodException ex)
						{
							throw new FrontendException("Bean "+klass+" does not have a no-arg constructor", ex);
						}

						// getMethods includes inherited public methods, such as getClass from
						// Object.
						global::java.lang.reflect.Method[] methods = klass.getMethods();

						if (methods == null || methods.Length <= 0)
							throw new FrontendException("Bean "+klass+" does not have any method");

						// Keyed by name, so among overloads sharing a name only the last one put
						// is seen by the setter lookup.
						Map map = new global::java.util.HashMap(methods.Length);
						global::java.util.List properties = new ArrayList();

						for (int i = 0; i < methods.Length; ++i)
							map.put(methods[i].getName(), methods[i]);

						// A property needs a get or is method with no parameters, where is only
						// counts when it returns primitive boolean. It also needs a set method
						// taking exactly one parameter of the getter's return type.
						// getName():String with setName(String) qualifies; getClass has no
						// setClass, so it is skipped.
						for (int i = 0; i < methods.Length; ++i)
						{
							String name = methods[i].getName();
							String s = "get";
							if (!name.StartsWith(s))
							{
								s = "is";
								if (!name.StartsWith(s))
									continue;
							}
							Class[] parameters = methods[i].getParameterTypes();
							if ((parameters == null || parameters.Length == 0) && (!s.Equals("is") || methods[i].getReturnType().Equals(global::java.lang.Boolean.TYPE)))
							{
								global::java.lang.reflect.Method setter = (global::java.lang.reflect.Method)map.get("set"+methods[i].getName().Substring(s.Length));
								if (setter != null)
								{
									parameters = setter.getParameterTypes();
									if (parameters != null && parameters.Length == 1 && parameters[0].Equals(methods[i].getReturnType()))
										properties.add(new Pair(this, methods[i], setter));
								}
							}
						}
						// A bean with no qualifying property is rejected rather than producing an
						// empty structure.
						if (properties.size() == 0)
							throw new FrontendException("Bean "+klass+" does not have any properties");
						// The requested local part is kept, but the namespace is replaced by one
						// derived from the module. Without a parser, or without a class comment,
						// the type has no description and internal CAA level.
						String ln = typeName.getLocalPart();
						String moduleName = "framework";
						String info = "moduleName";
						String description = null;
						global::java.util.List otherComments = null;
						int caaLevel = com.quavanex.catjwsinfra.catjwsitools.model.IModelElement_Fields.CAA_INTERNAL;
						GUID iid = null;
						ParserResult beanResult = null;
						if(_javaParser != null)
						{
							beanResult = _javaParser.parseClass(MainUtils.QNametoTypeName(typeName));
							String[] location = JavaFrontend.getV5Location(beanResult.getFile());
							moduleName = location[0];
							info = location[1];
							// The class comment is looked up by the fully qualified class name;
							// its parsed tags supply the description, other comments, CAA level
							// and interface id.
							String classComment = beanResult.getComment(klass.getName());
							if(classComment != null)
							{
								CommentResult comment = _commentParser.parseComment(classComment);
								description = comment.getDescription();
								otherComments = comment.getOtherComments();
								caaLevel = comment.getCaaLevel();
								iid = comment.getIid();
							}
						}
						QName typeClassName = new QName(Namespaces.getXsdNamespace(moduleName), ln);
						StructureType s_type = new StructureType(typeClassName, description, otherComments, caaLevel);
						s_type.addExtension("java.type", new JavaType(klass.getName(), "null", s_type, iid));
						s_type.addExtension("java.v5location", new V5LocationInfo(moduleName, info, s_type));
						// The structure is cached before its fields are resolved, so a property
						// whose type is this same bean resolves to this entry.
						_types.put(typeName, s_type);
						global::java.util.List fields = new ArrayList();
						for(int i = 0; i < properties.size(); ++i)
						{
							Pair prop = (Pair)properties.get(i);
							String key = prop.getter.getName();
							String s = "get";
							if(!key.StartsWith(s) && !key.StartsWith("is"))
								continue;
							// "get" is stripped as three characters and "is" as two, so getName
							// gives "Name" and isActive gives "Active"; that suffix becomes the
							// field name.
							String k = key.Substring(key.StartsWith(s) ? 3 : 2);
							String fieldComment = null;
							global::java.util.List fieldOtherComments = null;
							QName qname = null;
							if(beanResult != null)
							{
								// A field comment is looked up under the class name plus "._" plus
								// the property name, such as "a.B._Name". A replica tag there,
								// keyed "_Name", overrides the Java return type.
								String str = beanResult.getComment(klass.getName() + "._" + k);
								if(str != null)
								{
									CommentResult comment = _commentParser.parseComment(str);
									fieldComment = comment.getDescription();
									fieldOtherComments = comment.getOtherComments();
									qname = (QName)comment.getReplicas().get("_" + k);
								}
							}
							if(qname == null)
								qname = getExternalName(prop.getter.getReturnType());
							IType fieldType = createType(qname);
						    IField ivalue = createField(new QName(k), fieldComment, fieldOtherComments, fieldType);
							fields.add(ivalue);
						}

						// set fields
						s_type.setFields(fields);
						// Fields are set only after every field type is resolved; until then the
						// cached structure has none.
						type = s_type;
					}
				}
			}
			return type;
		}

		/**
		 * Looks for an xsd file in all the directories
		 */
		[com.ms.vjsharp.cor.JavaFlags(0)]
		[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjwsinfra/catjwsitools/frontend/FrontendException;")]
		public virtual File findXsd(String xsdName)
		{
			// Each source directory path yields its grandparent as a private root and its
			// great-grandparent as a local root. For /w/Fw/Mod/src, the private root is /w/Fw and
			// the local root is /w.
			File xsd = null;

			// The sets merge roots shared by several source directories. Their iteration order is
			// unspecified, so when several roots hold the file, which one is picked is not fixed.
			Set locals = new HashSet();
			Set privates = new HashSet();

			for (Iterator i=_srcDirs.iterator(); i.hasNext(); )
			{
				File src = new File( (String)i.next() );
				String local = src.getParent();
				if(local != null)
				{
					String general = new File(local).getParent();
					if(general != null)
					{
						File generalDir = new File( general );
						if(! privates.contains( generalDir )){
							privates.add( generalDir );
						}
						
						String generalParent = new File(general).getParent();
						if(generalParent != null)
						{
							File generalParentDir = new File( generalParent );
							if(! locals.contains( generalParentDir )){
								locals.add( generalParentDir );
							}
						}
					}
				}
			}
			
			// Loop for each 'xsd' directory.
			String path = File.separator + "CNext" + File.separator + "resources" + File.separator + "xsd" + File.separator + xsdName;
			// The first search looks below each private root for the fixed resources/xsd subpath.
			for(Iterator i=privates.iterator(); i.hasNext(); )
			{
				File test = new File((File)i.next(), path);
				if (test.exists()) // we have found the file
				{
					xsd = test;
					break;
				}
			}
			
			// Default V5 directory
			path = File.separator;
			// The second search uses a directory named by an environment variable below each local
			// root. It runs even after a private hit, and a hit here replaces the earlier result.
			CATEnvironment env = CATServiceUtilities.getInstance().getCurrentEnvironment();
			String var = null;
			if(env != null) var = env.getValue("MkmkOS_VAR", null);
			// Without the variable, this prints a warning and returns whatever the private search
			// found, possibly null.
			if (var == null)
			{
				MainUtils.trace.println("WARNING: MkmkOS_var is not defined / Unable to validate input replica tags");
				return xsd;
			}
			path += var + File.separator + "resources" + File.separator + "xsd" + File.separator + xsdName;
			
			// Loop for each 'xsd' directory.
			for(Iterator i=locals.iterator(); i.hasNext(); )
			{
				File test = new File((File)i.next(), path);
				if (test.exists()) // we have found the file
				{
					xsd = test;
					break;
				}
			}

			return xsd;
		}

	    /// <summary>
	    /// Shared type cache, filled by the constructor and by createType.
	    /// </summary>
	    private global::java.util.Map _types;
		private ParserModel _javaParser;
		private CommentModel _commentParser;
		
		/// <summary>
		/// The elements are directory paths as strings, since findXsd casts each one to String.
		/// </summary>
		[com.ms.vjsharp.cor.JavaFlags(0)]
		public Set _srcDirs;

		//
		// Helper class
		//
		[com.ms.vjsharp.cor.InnerAttribute]
		[com.ms.vjsharp.cor.JavaFlags(32)]
		public class Pair
		{
			/// <summary>
			/// Couples the getter and setter of one bean property. Instances are made only after
			/// createType has checked the two methods against each other.
			/// </summary>
			[com.ms.vjsharp.cor.JavaFlags(0)]
			public Pair(JavaFactory factory, global::java.lang.reflect.Method getter, global::java.lang.reflect.Method setter)
			{
				this._factory = factory;

				this.getter = getter;
				this.setter = setter;
			}

			/// <summary>
			/// Its name gives the field name, and its return type gives the field type.
			/// </summary>
			[com.ms.vjsharp.cor.JavaFlags(0)]
			public global::java.lang.reflect.Method getter;

			/// <summary>
			/// createType reads only the getter; the setter is kept with it.
			/// </summary>
			[com.ms.vjsharp.cor.JavaFlags(0)]
			public global::java.lang.reflect.Method setter;

			[com.ms.vjsharp.cor.JavaFlags(32770)]
			[System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
			private JavaFactory _factory;
		}
	}
}
