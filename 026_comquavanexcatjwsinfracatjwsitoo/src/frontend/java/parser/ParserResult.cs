using java.lang;
using System;
using CATTrace = com.quavanex.catjsystem.CATTrace;
namespace com.quavanex.catjwsinfra.catjwsitools.frontend.java.parser
{
	
	using global::java.io;
	
	
	using global::java.util;
	
	/// <summary> </summary>
	public class ParserResult
	{
		/// <summary>* trace for internals */
		private static readonly CATTrace _intTrace = global::com.quavanex.catjsystem.CATTrace.getTrace(typeof(ParserResult).FullName + ".internal");
		
		/// <summary>* maps the local name to the qualified name */
		private Map _importedClassMap;
		
		/// <summary>* set of package names */
		private Set _importedPackageSet;
		
		/// <summary>* maps method name to comment */
		private Map _commentsMap;
		
		/// <summary>* maps method name to list of parameters */
		private Map _paramNamesMaps;
		
		/// <summary>* associated file */
		private File _file;
		
		/// <summary> constructor</summary>
		public ParserResult(File /*@NonNull*/ file)
		{
			// Fresh maps per result keep imports and comments of one source file from leaking into
			// another.
			_importedClassMap = new HashMap();
			_importedPackageSet = new HashSet();
			_commentsMap = new HashMap();
			_paramNamesMaps = new HashMap();
			
			// Registers default import :
			_importedPackageSet.add("java.lang");
			
			// Registers primitive types
			_importedClassMap.put("boolean", "boolean");
			// Primitive names map to themselves so getQualifiedName resolves them without a
			// package search; char and void are not registered here.
			_importedClassMap.put("byte", "byte");
			_importedClassMap.put("short", "short");
			_importedClassMap.put("int", "int");
			_importedClassMap.put("long", "long");
			_importedClassMap.put("float", "float");
			_importedClassMap.put("double", "double");
			_importedClassMap.put("String", "java.lang.String");
			_importedClassMap.put("Object", "java.lang.Object");
			
			_file = file;
		}
		
		/*@ThrowsAll@{Returned=(1;java/io/File);
		ReturnValue=_file;}@*/
		
		/// <summary>* getter file */
		virtual public File getFile()
		{
			return _file;
		}
		
		/*@ThrowsAll@{Returned=(1;java/util/List);
		ReturnValue=((List) _paramNamesMaps.get(name));}@*/
		
		/// <summary>* Fetches the method's parameter names into the result.
		/// 
		/// </summary>
		/// <param name="name">the Method / Constructor's name
		/// </param>
		virtual public List getParameterNames(System.String /*@NonNull*/ name)
		{
			return ((List) _paramNamesMaps.get(name));
		}
		
		/*@ThrowsAll@{Returned=(1;java/lang/String);
		ReturnValue=((System.String) _commentsMap.get(name));}@*/
		
		/// <summary>* Get a Javadoc comment.
		/// 
		/// </summary>
		/// <param name="name">the class / method name
		/// </param>
		virtual public System.String getComment(System.String /*@NonNull*/ name)
		{
			return ((System.String) _commentsMap.get(name));
		}
		
		/*@ThrowsAll@{Returned=(1;java/lang/String);
		ReturnValue=new StringBuffer().append("[ file = ").append(_file).append("
		", "methods = ").append(_paramNamesMaps).append("
		", "comments = ").append(_commentsMap).append("]").toString();}@*/
		
		public override System.String ToString()
		{
			return new System.Text.StringBuilder().Append("[ file = ").Append(_file).Append("\nmethods = ").Append(_paramNamesMaps).Append("\ncomments = ").Append(_commentsMap).Append("]").ToString();
		}
		
		/// <summary>* Registers the method's parameter </summary>
		public virtual void  addParameterNames(System.String name, List parameterNames)
		{
			if (_intTrace.isActivated())
				_intTrace.println("addParameterNames(" + name + "," + parameterNames + ")");
			_paramNamesMaps.put(name, parameterNames);
		}
		
		/// <summary>* Adds a Javadoc comment to the result. </summary>
		public virtual void  addComment(System.String name, System.String comment)
		{
			if (_intTrace.isActivated())
				_intTrace.println("addComment(" + name + "," + comment + ")");
			_commentsMap.put(name, comment);
		}
		
		/// <summary>* Adds an import declaration to the result. </summary>
		public virtual void  addImport(System.String importValue)
		{
			if (_intTrace.isActivated())
				_intTrace.println("addImport(" + importValue + ")");
			
			// Only a trailing ".*" marks a package import; "java.util.*" stores "java.util" as the
			// package.
			int lastDot = SupportClass.StringSupport.LastIndexOf(importValue, ".*");
            if (lastDot != -1)
            {
				// a package import e.g.. import java.util.*
				_importedPackageSet.add(SupportClass.StringSupport.Substring(importValue, 0, lastDot));
			}
			else
			{
				// a class import
				lastDot = SupportClass.StringSupport.LastIndexOf(importValue, ".");
				// For a class import the local name is the text after the last dot, e.g.
				// "java.util.List" maps "List" to it; a later import with the same simple name
				// overwrites the earlier one.
				System.String localName = SupportClass.StringSupport.Substring(importValue, (1 + lastDot));
				_importedClassMap.put(localName, importValue);
			}
		}
		
		/// <summary>* Returns the qualified name associated to a identifier type
		/// 
		/// </summary>
		/// <param name="localName">the local name i.e. the name as used in source code</param>
		/// <returns> the qualified name i.e. the name with its package
		/// </returns>
		virtual public System.String getQualifiedName(System.String /*@NonNull*/ localName)
		{
			// A name that already contains a dot is treated as qualified and returned unchanged.
			if (SupportClass.StringSupport.IndexOf(localName, '.') != -1)
				return localName;
			
			System.String fqName = (System.String) _importedClassMap.get(localName);
			if (fqName == null)
			{
				Iterator pkgIt = _importedPackageSet.iterator();
				Class clazz = null;
				// Each imported package is tried by loading the class at runtime, so only classes
				// reachable from this process resolve; the set's iteration order decides which
				// package wins on ambiguity.
				while (clazz == null && pkgIt.hasNext())
				{
					System.String pkg = (System.String) pkgIt.next();
					fqName = pkg + "." + localName;
					try
					{
						// A miss throws and is traced, then the search continues with the next
						// package.
						clazz = Class.forName(fqName);
					}
					catch (ClassNotFoundException e)
					{
						_intTrace.printStackTrace(e);
					}
					if (clazz != null)
						_importedClassMap.put(localName, fqName);
				}
				// An unresolved name falls back to the local name itself rather than null.
				if (clazz == null)
					fqName = localName;
			}

			if (_intTrace.isActivated())
				_intTrace.println("getQualifiedName(" + localName + ") = " + fqName);
			return fqName;
		}
	}
}
