/*
 * Finds the Java source file for a dotted class name under a set of source directories and parses
 * it into a ParserResult. The constructor stores the directory set and creates a single
 * JavaParser. parseClass reuses that parser for each file it reads, calling ReInit on the new
 * stream before CompilationUnit fills the result. A missing source file, or a read or parse
 * failure, is raised as a FrontendException.
 */
using java.lang;
using System;
using CATTrace = com.quavanex.catjsystem.CATTrace;
namespace com.quavanex.catjwsinfra.catjwsitools.frontend.java.parser
{
    using FrontendException = com.quavanex.catjwsinfra.catjwsitools.frontend.FrontendException;
    using JavaParseException = com.quavanex.catjwsinfra.catjwsitools.frontend.javadoc.parser.ParseException;
	
	using global::java.io;
	
	
	using global::java.util;
	
	public class ParserModel
	{
		
		// --------------------------------------------
		// Attributes --------------------------------
		// --------------------------------------------
		
		/// <summary>* trace for this class */
		
		private static readonly CATTrace _trace = global::com.quavanex.catjsystem.CATTrace.getTrace(typeof(ParserModel));
		
		/// <summary>* trace for internals */
		
		private static readonly CATTrace _intTrace = global::com.quavanex.catjsystem.CATTrace.getTrace(typeof(ParserModel).FullName + ".internal");
		
		/// <summary>* JavaParser */
		public IJavaParser _parser;
		
		/// <summary>* list of source dirs */
		public Set _srcDirs;
		
		/// <summary>* does the parser run in debug mode */
		public bool _debugMode;

		/// <summary>* A model reading the sources found under the given directories */
		public ParserModel(Set srcDirs)
		{
			_srcDirs = srcDirs;
			// The same parser object serves every parseClass call, and ReInit is what points it at
			// the next input stream.
			_parser = new JavaParser();
		}
		
		// --------------------------------------------
		// Methods -----------------------------------
		// --------------------------------------------
		
		/// <summary>* Class parser */
		
		/*@ThrowsAll@{ParameterName=className; Required=(1; Exception); Returned=(1; ParserResult);  Thrown=(1; FrontendException); CatchErrors=(1; java.lang.Throwable)}@*/
		virtual public ParserResult parseClass(System.String /*@NonNull*/ className)
		{
			ParserResult parserResult = null;
			
			File parsedSourceFile = null;
			
			Iterator it = _srcDirs.iterator();
			// For example, "a.b.C" becomes "a/b/C.java" on a platform whose separator is '/'. The
			// path is then resolved against each source directory in turn.
			System.String fileName = SupportClass.StringSupport.Replace(className, '.', File.separatorChar) + ".java";
			// The loop does not stop at the first match. Every directory holding a readable copy
			// is parsed, and the copy found last in the set's iteration order supplies the
			// returned result.
			while (it.hasNext())
			{
				File javaFile = new File((System.String) it.next(), fileName);

				if (_intTrace.isActivated())
					_intTrace.println("Checking " + javaFile);

				if (javaFile.exists() && javaFile.canRead())
				{
					FileInputStream stream = null;
					try
					{
						if (_trace.isActivated())
							_trace.println("Parsing " + javaFile);
						
						stream = new FileInputStream(javaFile);
						
						// Each matching file gets a fresh ParserResult, so a later match replaces
						// the earlier output instead of merging with it.
						parserResult = new ParserResult(javaFile);
						
						_parser.ReInit(stream);
						
						_parser.CompilationUnit(parserResult);
						
						parsedSourceFile = javaFile;
					}
					catch (FileNotFoundException fnfe)
					{
						throw new FrontendException("JavaFrontend error: unable to parse source file " + javaFile, fnfe);
					}
					catch (JavaParseException jpe)
					{
						throw new FrontendException("JavaFrontend error: error during parsing of file " + javaFile, jpe);
					}
					catch (System.Exception throwable)
					{
						Throwable wrappedThrowable = SupportClass.ThrowableWrapper.wrapThrowable(throwable);
						wrappedThrowable.printStackTrace();
						MainUtils.assert_(false);
					}
					finally
					{
						// The stream is null only when the FileInputStream constructor failed, so
						// close runs only for a file that was actually opened.
						if (stream != null)
							stream.close();
					}
				}
			}
			
			// parsedSourceFile is set only after CompilationUnit returns. If no directory had a
			// readable file, it is still null here and the error names the class.
			if (parsedSourceFile == null)
				throw new FrontendException("JavaFrontend error: unable to find the source code for class " + className);
			
			return parserResult;
		}
	}
}
