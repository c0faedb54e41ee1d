using com.quavanex.catjsystem.catjsyodt;
using com.quavanex.catjsystem.catjsyprofiler;
using com.ms.vjsharp.cor;
using com.ms.vjsharp.lang;
using System;

namespace com.quavanex.catjsystem.catjsyodt
{
	
	/// <summary>
	/// Base abstract implementation for CATIOdtSupport. 
	/// <BR><B>Role:</B>CATCommonOdtSupport allows to easyly implement
	/// the <tt>CATIOdtSupport</tt> interface. All that is left
	/// to do by secondary developpers is to define I/O methods 
	/// (console-based or UI-based) and provide an access to
	/// environment variables. This abstract class implements all other methods.
	/// </summary>
	[JavaInterfaces("2;com/quavanex/catjsystem/catjsyodt/CATIOdtSupport;com/quavanex/catjsystem/catjsyodt/CATIFileAccess;")]
	public abstract class CATCommonOdtSupport : CATIOdtSupport, CATIFileAccess
	{
		
		/// <summary>
		/// Constructor - Initialize session member.
		/// </summary>
		public CATCommonOdtSupport(CATSession iSession)
		{
			// The session may be null; getSession returns it unchanged.
			_session = iSession;
			
		}

		private CATSession _session;


		/// <summary>
		/// Used
		/// <p>Get session associated to odt instance.</p>
		/// </summary>
		public virtual CATSession getSession()
		{
			return _session;
			
		}


		/// <summary>
		/// Abstract method to get property informations (similar to System.getProperty method)
		/// </summary>
		/// <param name="iName">: property name</param>
		public abstract string getProperty(string iName);


		/// <summary>
		/// Used
		/// <p>Get name of management file.</p>
		/// </summary>
		/// <returns> the name of the log or management file.</returns>
		public virtual string getOdtName()
		{
			// Without a system property named ODT_LOG_NAME this returns null.
			return getProperty("ODT_LOG_NAME");
			
		}


		/// <summary>
		/// Abstract method to get environment variable informations 
		/// (used to get environment variables not defined as Properties)
		/// </summary>
		/// <param name="iVarName">: variable name</param>
		public abstract string getenv(string iVarName);


		/// <summary>
		/// Method to get file separator string
		/// </summary>
		public virtual string getFileSeparator()
		{
			// The separator is read from the runtime's system properties, so paths follow the host
			// platform.
			return getProperty("file.separator");
			
		}


		/// <summary>
		/// Abstract method to read an input stream
		/// </summary>
		/// <param name="iFileName">: file name</param>
		[JavaThrownExceptions("1;java/io/FileNotFoundException;")]
		public abstract java.io.InputStream readFile(string iFileName);


		/// <summary>
		/// Method to read ADL input stream (file is in which Local ADL input directory)
		/// </summary>
		/// <param name="iFileName">: File name</param>
		[JavaThrownExceptions("1;java/io/FileNotFoundException;")]
		public virtual java.io.InputStream readOdtInFile(string iFileName)
		{
			// Each ODT directory comes from a system property, not from the environment file read
			// by getenv, so it must be passed on the java command line.
			System.String file = getProperty("ADL_ODT_IN");
			if (file == null)
			{
				printTrace("Error: env. var. 'ADL_ODT_IN' missing. Use java parameter ADL_ODT_IN=[input Adele directory]");
				// A missing directory is reported through printTrace and gives a null stream
				// instead of an exception, so callers must check for null before reading.
				return null;
			}
			// The path is directory + separator + name, for example "in" + "/" + "a.txt" gives
			// "in/a.txt"; iFileName may itself hold subdirectories.
			return readFile(file + getFileSeparator() + iFileName);
			
		}


		/// <summary>
		/// Abstract method to write an output stream
		/// </summary>
		/// <param name="iFileName">: File name</param>
		[JavaThrownExceptions("1;java/io/IOException;")]
		public abstract java.io.OutputStream writeFile(string iFileName);


		/// <summary>
		/// Method to write ADL output stream (file is in which Local ADL output directory)
		/// </summary>
		/// <param name="iFileName">: File name</param>
		[JavaThrownExceptions("1;java/io/IOException;")]
		public virtual java.io.OutputStream writeOdtOutFile(string iFileName)
		{
			System.String file = getProperty("ADL_ODT_OUT");
			if (file == null)
			{
				printTrace("Error: env. var. 'ADL_ODT_OUT' missing. Use java parameter ADL_ODT_OUT=[output Adele directory]");
				return null;
			}
			// Creating any missing parent directories is left to writeFile.
			return writeFile(file + getFileSeparator() + iFileName);
			
		}


		/// <summary>
		/// Method to read ADL temp stream (file is in which Local ADL tmp directory)
		/// </summary>
		/// <param name="iFileName">: File name</param>
		[JavaThrownExceptions("1;java/io/FileNotFoundException;")]
		public virtual java.io.InputStream readOdtTmpFile(string iFileName)
		{
			System.String file = getProperty("ADL_ODT_TMP");
			if (file == null)
			{
				printTrace("Error: env. var. 'ADL_ODT_TMP' missing. Use java parameter ADL_ODT_TMP=[temporary Adele directory]");
				return null;
			}
			// The tmp directory is shared by reads and writes, so a file written through
			// writeOdtTmpFile can be read back here under the same name.
			return readFile(file + getFileSeparator() + iFileName);
			
		}


		/// <summary>
		/// Method to write ADL temp stream (file is in which Local ADL tmp directory)
		/// </summary>
		/// <param name="iFileName">: File name</param>
		[JavaThrownExceptions("1;java/io/IOException;")]
		public virtual java.io.OutputStream writeOdtTmpFile(string iFileName)
		{
			System.String file = getProperty("ADL_ODT_TMP");
			if (file == null)
			{
				printTrace("Error: env. var. 'ADL_ODT_TMP' missing. Use java parameter ADL_ODT_TMP=[temporary Adele directory]");
				return null;
			}
			return writeFile(file + getFileSeparator() + iFileName);
			
		}


		/// <summary>
		/// Abstract method to print a message to the console (or the ODT Management View, in GUI mode)
		/// </summary>
		/// <param name="iMessage">: Message</param>
		public abstract void printTrace(System.String iMessage);


		/// <summary>
		/// Abstract method to print a framed title to the console (or the ODT Management View, in GUI mode)
		/// </summary>
		/// <param name="iMessage">: Message</param>
		public abstract void printTitle(System.String iMessage);


		/// <summary>
		/// Abstract method to print a stack to the console (or the ODT Management View, in GUI mode)
		/// </summary>
		/// <param name="iMessage">: Message</param>
		/// <param name="iThrow">: Exeption to print</param>
		public abstract void printStack(System.String iMessage, java.lang.Throwable iThrow);


		/// <summary>
		/// Abstract method to activate a trace class
		/// </summary>
		/// <param name="iTraceName">: Name of trace to activate (obtained by calling class.getName())</param>
		public abstract void activateTrace(System.String iTraceName);


		/// <summary>
		/// Method to stop project
		/// </summary>
		public virtual void  stop()
		{
		}


		/// <summary>
		/// Return the runtime mode (remote, local, applet)
		/// </summary>
		public abstract int getMode();


		[JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
		[JavaFlags(4227077)]
		public virtual System.Object MemberwiseClone()
		{
			// This call raises CloneNotSupportedException unless the Java clone rules allow the
			// copy, so the memberwise copy happens only after that check passes.
			ObjectImpl.clone(this);
			return base.MemberwiseClone();
		}


		[JavaFlags(4227073)]
		public override System.String ToString()
		{
			// Gives the Java style class name and hash text rather than the .NET type name.
			return ObjectImpl.jloToString(this);
		}
	}
}
