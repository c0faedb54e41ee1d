/*
 * Runs a command-line tool that imports change order XML files through a shared import manager
 * singleton. It can also analyze those files, run test imports, call server maintenance methods,
 * or print usage and version text. Main first parses the arguments into instance fields, then
 * configures the shared logger from the parsed log and trace settings, and only then dispatches on
 * the chosen call type. Load and Analyze first resolve the input into a file list with
 * checkXMLFilesOrDir, then walk that list through file checks, parsing and import. The exit code
 * comes from whether the logger saw errors, not from any method's return value.
 */
using System;
using System.IO;
using COImport;
using COSettings;
using EPVersion;
using COImportManager;
using COXMLReader;
using System.Diagnostics;

namespace COLoader
{
	/// <summary>
	/// Holds every parsed command-line setting as an instance field. The private constructor means
	/// the only instance is the one Main creates. The private methods communicate through these
	/// fields rather than through parameters, so getCommandLine must run before any other method.
	/// </summary>
	internal class COLoader
	{
		/// <summary>
		/// Mode picked by getCommandLine and dispatched by the switch in Main. When several mode
		/// options appear, the last one parsed wins; for example '-co a.xml -analyze' yields
		/// Analyze with coInput still set. None is never assigned by the parser and would reach the
		/// default help branch.
		/// </summary>
		public enum CallType
		{
			Error = -1,
			None = 0,
			Load = 1,
			Info = 2,
			Analyze = 3,
			UnitTests = 4,
			InvalidateAll = 5,
			DeleteInvalid = 6
		}

		/// <summary>
		/// Selects which text showHelp prints. Because the info field starts at its default,
		/// RegularUsage is shown when the help branch is reached without a specific usage option.
		/// </summary>
		public enum InfoType
		{
			RegularUsage = 0,
			ExtendedUsage = 1,
			Version = 2,
			HelpAndSupport = 3
		}

		/// <summary>
		/// Raw argument of -co, +co, -file, -dir or +dir. checkXMLFilesOrDir later interprets it as
		/// a file, a directory or a wildcard pattern.
		/// </summary>
		private string coInput = "";
		/// <summary>
		/// Files resolved from coInput by checkXMLFilesOrDir. It stays null until that method
		/// assigns it, and unitTests relies on that to tell whether a list exists.
		/// </summary>
		private string[] coFiles;
		/// <summary>
		/// Set by +co or +dir and never cleared. It makes directory and pattern searches recurse
		/// into sub-directories.
		/// </summary>
		private bool includeSubDirs;
		
		/// <summary>
		/// Single file from -file or +file; it is also set when checkXMLFilesOrDir finds that
		/// coInput is an existing file. executeServerMethod and unitTests read it.
		/// </summary>
		private string coFile = "";
		private string coDir = "";
		/// <summary>
		/// The Load branch imports nothing when this is empty, because it only initializes the
		/// import manager for a non-empty id.
		/// </summary>
		private string projectId = "";
		private string prcId = "";
		/// <summary>
		/// Product specification or calc model id from -ps, -prodspec, -cm or -calcmodel. Only
		/// executeServerMethod passes it on.
		/// </summary>
		private string psId = "";

		/// <summary>
		/// Directory of the running executable, computed at the start of getCommandLine and used by
		/// invokeProcess to locate the program it starts.
		/// </summary>
		private string installDir = "";

		/// <summary>
		/// Set by +file. It routes Load to importXMLFileWithoutChecks, bypassing checkXMLFilesOrDir
		/// and the per-file checks.
		/// </summary>
		private bool importSingleFileWithoutChecks;
		/// <summary>
		/// Log file handed to the logger. -log replaces it and -nolog sets it to the empty string.
		/// </summary>
		private string logFile = "COLoader.log";
		/// <summary>
		/// Empty, 'trace' or 'debug' as set by the trace and debug options; Main converts it with
		/// GetTraceLevel.
		/// </summary>
		private string traceLevel = "";
		private string traceCategory = "";

		/// <summary>
		/// Message that the Error branch of Main logs as fatal. getCommandLine and
		/// checkXMLFilesOrDir write it.
		/// </summary>
		private string error = "";
		private COLoader.InfoType info;
		/// <summary>
		/// Starts as Error, and getCommandLine resets it to Error before parsing, so an argument
		/// list that selects no mode dispatches to the Error branch.
		/// </summary>
		private COLoader.CallType call = COLoader.CallType.Error;

		private COLoader()
		{
		}

		/// <summary>
		/// Entry point; the main thread runs in a single-threaded apartment. Returns 0, or 1 when
		/// the logger reports that errors were logged during the run.
		/// </summary>
		[STAThread]
		public static int Main(string[] args)
		{		
			COLoader coLoader = new COLoader();

			// Parsing must come before logger setup because the log file, trace level and trace
			// category are themselves command-line options.
			string commandLine = coLoader.getCommandLine(args);

			COImport.COLogger.Instance.TraceLevel = COImport.COLogger.Instance.GetTraceLevel(coLoader.traceLevel);		
			COImport.COLogger.Instance.DebugCategories = coLoader.traceCategory;
			// Initialize receives the log file only after the level and categories are set. With
			// -nolog the file name passed is empty.
			COImport.COLogger.Instance.Initialize(coLoader.logFile, coLoader.traceLevel);

			COImport.COLogger.Instance.Log("COLoader - version "+EPVersion.EPVersionInfo.getMajorMinor());
            COImport.COLogger.Instance.Log(EPVersion.EPVersionInfo.getCopyRight());
                        
            // Logs the echoed options; for example '-co in.xml -project P1' is logged as 'COLoader
            // -co in.xml -project P1...'.
            string log = "COLoader "+commandLine+"...";
            COImport.COLogger.Instance.Log(log);
				
			switch (coLoader.call)
			{
				case COLoader.CallType.Error:
				    log = coLoader.error;
					COImport.COLogger.Instance.FatalError(log);
					break;
					
				case COLoader.CallType.Load:
					// Allow single files to be imported with '+file'
					if (coLoader.importSingleFileWithoutChecks)
					{
					    // Both Load paths need a project id. Without one, no import manager is
					    // initialized and no file is imported.
					    if (coLoader.projectId != "")
					    {
						    // Import runs only after Initialize, Connect and SetProjectId have all
						    // succeeded inside initializeImportManager.
						    if (coLoader.initializeImportManager(coLoader.projectId))
						    {
							    coLoader.importXMLFileWithoutChecks(coLoader.coFile);
						    }
					    }				    
				    }
				    else if (coLoader.checkXMLFilesOrDir(coLoader.coInput))
					{
					    if (coLoader.projectId != "")
					    {
						    if (coLoader.initializeImportManager(coLoader.projectId))
						    {
							    coLoader.importXMLFiles(coLoader.coFiles);
						    }
					    }
				    }
				    else
				    {
                        // checkXMLFilesOrDir returned false and left its reason in error.
                        log = coLoader.error;
					    COImport.COLogger.Instance.FatalError(log);
				    }
					break;

				case COLoader.CallType.Analyze:
					// Analyze needs no project or login. It resolves the files and parses each one
					// without importing.
					if (coLoader.checkXMLFilesOrDir(coLoader.coInput))
					{
						coLoader.analyzeXMLFiles(coLoader.coFiles);
					}
					else
					{
						COImport.COLogger.Instance.FatalError(coLoader.error);
					}
					break;
				   
				case COLoader.CallType.UnitTests:
					// The boolean result is not used; the exit code depends only on what the
					// logger recorded.
					coLoader.unitTests();
					break;
				  
				// Both server maintenance modes share one path, and the call value selects which
				// server method runs.
				case COLoader.CallType.InvalidateAll:
				case COLoader.CallType.DeleteInvalid:
					coLoader.executeServerMethod(coLoader.call);
					break;
				  
				// Info and any unhandled value, such as None, show help text.
				case COLoader.CallType.Info:
				default:
					coLoader.showHelp(coLoader.info);
					break;
			  }
		
			// exitcode starts at 0 and becomes 1 only when the logger has recorded errors. No
			// method's boolean result feeds into it.
			int exitcode = 0;
			if (exitcode == 0 && COImport.COLogger.Instance.SawErrors())
			{
				exitcode = 1;
			}
		
			coLoader.done(exitcode);

			// flushes pending log entries from cache
			COImport.COLogger.Instance.Terminate();

			return exitcode;
		}

		/// <summary>
		/// fetch command line arguments
		///    parse command line arguments
		///    set global variables accordingly
		///</summary>	
		private string getCommandLine(string[] arguments)
		{
			{	// determine installation (.i.e. current execution) directory
				// Derives installDir by cutting the module name and its preceding separator off
				// the full executable path. For 'D:\app\COLoader.exe' (19 chars) with module
				// 'COLoader.exe' (12 chars), the kept length is 19-13=6, giving 'D:\app'.
				Process currentProcess = Process.GetCurrentProcess();
				string file = currentProcess.MainModule.FileName;
				string module = currentProcess.MainModule.ModuleName;
				int fileLen = file.Length;
				int modLen = module.Length;
				if (file.EndsWith(module))
				{
					installDir = file.Substring(0, fileLen-(modLen+1));
				}
				else
				{
					// Falls back to the current directory when the full path does not end with the
					// module name.
					installDir = ".";
				}
			}

			string cmdline = "";
			// With an empty argument list, or one holding only modifier options such as -project,
			// call stays Error.
			call = CallType.Error;

			// Options that take a value pre-increment i to consume it. When the next argument
			// starts with '-', i is still advanced, so that argument is swallowed rather than
			// parsed as an option; for example '-co -nolog' reports missing input and never
			// applies -nolog.
			for (int i = 0; i < arguments.Length; i++)
			{
				// option collects the option and its value, both for the echoed command line and
				// for the unknown-option message.
				string option = arguments[i];
				if (arguments[i].Equals("-co"))
				{
					if (++i < arguments.Length && !arguments[i].StartsWith("-"))
					{
						call = COLoader.CallType.Load;
						coInput = arguments[i];
						option += " "+coInput;
					}
					else
					{
						error = "No input file(s) specified";
						call = COLoader.CallType.Error;
					}
				}
				else if (arguments[i].Equals( "+co"))
				{
					if (++i < arguments.Length && !arguments[i].StartsWith("-"))
					{
						includeSubDirs = true;
						call = COLoader.CallType.Load;
						coInput = arguments[i];
						option += " "+coInput;
					}
					else
					{
						error = "No input file(s) specified";
						call = COLoader.CallType.Error;
					}
				}
				else if (arguments[i].Equals("-file"))
				{
					if (++i < arguments.Length && !arguments[i].StartsWith("-"))
					{
						call = COLoader.CallType.Load;
						// -file also sets coInput, so Load still goes through checkXMLFilesOrDir,
						// which treats the value as a single existing file.
						coInput = coFile = arguments[i];
						option += " "+coFile;
					}
					else
					{
						call = COLoader.CallType.Error;
						error = "No input file specified";
					}
				}
				else if (arguments[i].Equals("+file"))
				{
					if (++i < arguments.Length && !arguments[i].StartsWith("-"))
					{
						call = COLoader.CallType.Load;
						// +file leaves coInput unchanged because the unchecked Load path reads
						// only coFile.
						importSingleFileWithoutChecks = true;
						coFile = arguments[i];
						option += " "+coFile;
					}
					else
					{
						call = COLoader.CallType.Error;
						error = "No input file specified";
					}
				}
				else if (arguments[i].Equals("-dir") || arguments[i].Equals("-directory"))
				{
					if (++i < arguments.Length && !arguments[i].StartsWith("-")) 
					{
						call = COLoader.CallType.Load;
						// -dir sets coInput too; checkXMLFilesOrDir then recognizes it as a
						// directory and lists its *.xml files.
						coInput = coDir = arguments[i];
						option += " "+coDir;
					}
					else
					{
						call = COLoader.CallType.Error;
						error = "No input directory specified";
					}
				}
				else if (arguments[i].Equals("+dir") || arguments[i].Equals("+directory"))
				{
					if (++i < arguments.Length && !arguments[i].StartsWith("-")) 
					{
						call = COLoader.CallType.Load;
						coInput = coDir = arguments[i];
						option += " "+coDir;
						includeSubDirs = true; 
					}
					else
					{
						error = "No input directory specified";
						call = COLoader.CallType.Error;
					}
				}
				else if (arguments[i].Equals("-project"))
				{
					if (++i < arguments.Length && !arguments[i].StartsWith("-"))
					{
						projectId = arguments[i];
						option += " "+projectId;
					}
					else
					{
						error = "No project specified";
						call = COLoader.CallType.Error;
					}
				}
				else if (arguments[i].Equals("-invalidateall"))
				{
					// Server-method modes take no input list. executeServerMethod uses the
					// -project, -ps and optional -file values instead.
					call = COLoader.CallType.InvalidateAll;
				}
				else if (arguments[i].Equals("-deleteinvalid"))
				{
					call = COLoader.CallType.DeleteInvalid;
				}
				else if (arguments[i].Equals("-garbagecollect"))
				{
					// specifying an unknown option makes COLoader exit and fail
					// so for legacy the option is still accepted and mapped to the new option
					call = COLoader.CallType.DeleteInvalid;
				}
				else if (arguments[i].Equals("-skipservermethods") || arguments[i].Equals("-noservermethods"))
				{
					// Stored in the shared settings singleton rather than on this object.
					COSettings.COSettingsManager.Instance.CallServerMethods = false;
				}
				else if ((arguments[i].Equals("-ps") && i+1 < arguments.Length) ||
					(arguments[i].Equals("-cm") && i+1 < arguments.Length) ||
					(arguments[i].Equals("-prodspec") && i+1 < arguments.Length) ||
					(arguments[i].Equals("-calcmodel") && i+1 < arguments.Length))
				{
					// These four aliases check only that a following argument exists, not that it
					// lacks a leading '-'. With no following argument the option falls through to
					// the unknown-option branch.
					psId = arguments[++i];
					option += " "+psId;
				}
				else if (arguments[i].Equals("-test"))
				{
					call = COLoader.CallType.UnitTests;
				}
				else if (arguments[i].Equals("-analyze") )
				{
					call = COLoader.CallType.Analyze;
				}
				else if (arguments[i].Equals("-usage"))
				{
					call = COLoader.CallType.Info;
					info = COLoader.InfoType.RegularUsage;
				}
				else if (arguments[i].Equals("+usage"))
				{
					call = COLoader.CallType.Info;
					info = COLoader.InfoType.ExtendedUsage;
				}
				else if (arguments[i].Equals("-version") || arguments[i].Equals("-info"))
				{
					call = COLoader.CallType.Info;
					info = COLoader.InfoType.Version;
				}
				else if (arguments[i].Equals("-help") || arguments[i].Equals("-about"))
				{
					call = COLoader.CallType.Info;
					info = COLoader.InfoType.HelpAndSupport;
				}
				else if (arguments[i].Equals("-log"))
				{
					if (++i<arguments.Length && !arguments[i].StartsWith("-"))
					{
						logFile = arguments[i];
						option += " "+logFile;
					}
					else
					{
						error = "No log file specified";
						call = COLoader.CallType.Error;
					}
				}
				else if (arguments[i].Equals("-nolog"))
				{
					// An empty log file name is what Initialize receives in Main for -nolog.
					logFile = "";
				}
				else if (arguments[i].Equals("-nocommit"))
				{
					// Like -skipservermethods, this is stored in the shared settings singleton.
					COSettings.COSettingsManager.Instance.Commit = false;
				}
				else if (arguments[i].Equals("-trace"))
				{
					traceLevel = "trace";
				}
				else if (arguments[i].Equals("+trace"))
				{
					if (++i<arguments.Length && !arguments[i].StartsWith("-"))
					{
						traceLevel = "trace";
						traceCategory = arguments[i];
						option += " "+traceCategory;
					}
					else
					{
						traceCategory = "No trace category specified";
						call = COLoader.CallType.Error;
					}
				}
				else if (arguments[i].Equals("-debug"))
				{
					traceLevel = "debug";
				}
				else if (arguments[i].Equals("+debug"))
				{
					if (++i < arguments.Length && !arguments[i].StartsWith("-"))
					{
						traceLevel = "debug";
						traceCategory = arguments[i];
						option += " "+traceCategory;
					}
					else
					{
						traceCategory = "No debug category specified";
						call = COLoader.CallType.Error;
					}
				}
				else
				{
					// Unknown options are collected into one message; for example 'x' then 'y'
					// gives 'Unknown command line option(s) x y'. If error already held another
					// message, the option is appended after a space.
					call = COLoader.CallType.Error;
					if (error == "")
					{
						error = "Unknown command line option(s) ";
					}
					else
					{
						error += " ";
					}
					error += option;
				}

                // Builds the space-separated echo; for example the arguments '-co', 'a.xml',
                // '-nolog' yield '-co a.xml -nolog'.
                if (cmdline != "") cmdline += " ";
				cmdline += option;
			}
		
			return cmdline;
		}

		private string getXMLFile()
		{
			return coFile;
		}

		private string getXMLDir()
		{
			return coFile;
		}

		private string getProjectId()
		{
			return projectId;
		}

		private string getPRCId()
		{
			return prcId;
		}

		private string getVersionUUID(string xmlFile)
		{
			string version_uuid = "";
			if (xmlFile.Equals(""))
			{
				return version_uuid;
			}

			return version_uuid;
		}

		///<param name="application">Application to execute</param>
		///<param name="commandLine">Command line</param>
		///return exitcode
		private int invokeProcess(string application, string commandLine, string task)
		{
			int exitcode = 0;
		
			// Runs the named program from installDir with standard output redirected, so that its
			// lines can be copied into the log.
			string application_with_path = installDir+"\\"+application;

			Process process = new Process();
			process.StartInfo.UseShellExecute = false;
			process.StartInfo.RedirectStandardOutput = true;
			process.StartInfo.FileName = application_with_path;
			process.StartInfo.Arguments = commandLine;

			process.Start();

			DateTime start_time = process.StartTime;
			string log = task;
			log = log + " started at ";
			log = log + start_time;
			log = log + ".";
			COImport.COLogger.Instance.Log(log);

			StreamReader stream = process.StandardOutput;
			// Drains the output lines available so far, then waits up to one second for the
			// process to exit, and repeats until it has ended. This keeps the output pipe read
			// while the child runs.
			do
			{
				while (stream.Peek() >= 0)
				{
					COImport.COLogger.Instance.Log(stream.ReadLine());
				}
			}
			while (!process.WaitForExit(1000));

			DateTime exit_time = process.ExitTime;
			// Duration is the exit time minus the start time as the process reports them; for
			// example 10:00:00 to 10:02:30 logs 00:02:30.
			TimeSpan time_span = exit_time - start_time;
			log = task;
			log = log + " ended at ";
			log = log + exit_time;
			log = log + ".";
			COImport.COLogger.Instance.Log(log);

			log = "Duration ";
			log = log + time_span;
			log = log + ".";
			COImport.COLogger.Instance.Log(log);

			// The child's exit code is returned. 0 is logged as done without errors; any other
			// value is logged together with the code.
			exitcode = process.ExitCode;		

			log = task;
			if (exitcode == 0)
			{
				log = log + " done without errors.";
			}
			else
			{
				log = log + " done with errors (exitcode=";
				log = log + exitcode;
				log = log + ").";
			}
			COImport.COLogger.Instance.Log(log);
			return exitcode;
		}

		private void done(int exitcode)
		{
			if (exitcode == 0)
			{
				COImport.COLogger.Instance.Log("COLoader done");
			}
			else
            {
                COImport.COLogger.Instance.Log("COLoader done with errors");
            }
        }
		
		/// <summary>
		/// checks the settings provided in the commandline
		///    verification of XMLFile or XMLDir or XMLPattern
		///    
		///    can be:
		///       - existing file     e.g. C:\\back-up\\COI\\XML\\Engineering\\GNPT0069_001.xml
		///       - search pattern     e.g. C:\\back-up\\COI\\XML\\Engineering\\GNPT0069_*.xml
		///           must not contain directory path elements (like '*' and '?')
		///       - existing directory       e.g. C:\\back-up\\COI\\XML\\Engineering
		///   
		///    in latter two cases XMLFiles are evaluated from directory contents
		///    </summary>
		private bool checkXMLFilesOrDir(string xmlInfo)
		{	
		    string log;

            // Recursion applies only to pattern and directory input; a single file is taken as it
            // is.
            SearchOption recursiveSearchFlags = SearchOption.TopDirectoryOnly;
			if (includeSubDirs)
			{
                recursiveSearchFlags = SearchOption.AllDirectories;
            }
            // Any '*' or '?' marks a pattern. The text after the last '\' or '/' is the file
            // pattern, and the rest must be a plain directory.
            if (xmlInfo.IndexOf('*') >= 0 || xmlInfo.IndexOf('?') >= 0)
			{
				// search pattern
				int index = xmlInfo.LastIndexOfAny(new char[] { '\\', '/' });
				// For 'in\sub\a*.xml', index points at the last separator, so dir is 'in\sub' and
				// file is 'a*.xml'.
				string dir = xmlInfo.Substring(0, index);
				string file = xmlInfo.Substring(index+1);
				// Wildcards are accepted only in the file part; Directory.GetFiles receives them
				// as the search pattern, with dir as a plain path.
				if (dir.IndexOf('*') >= 0 || dir.IndexOf('?') >= 0)
				{
					error = "Directory name '"+dir+"' must not contain wildcard characters '*' or '?'";
					return false;
				}
				
				string searchPattern = file;

                // Matches are logged with a count and one description line per file from
                // getCOFileInfo.
                coFiles = Directory.GetFiles(dir, searchPattern, recursiveSearchFlags);
				log = "Search pattern '"+xmlInfo+"' ("+coFiles.GetLength(0)+" matches)";
				COImport.COLogger.Instance.Log(log);
				foreach (string xmlFile in coFiles)
				{
					COImport.COLogger.Instance.Log(getCOFileInfo(xmlFile));
				}
			}
			else if (File.Exists(xmlInfo) || Directory.Exists(xmlInfo))
			{
				// single file or directory
				FileAttributes attributes = File.GetAttributes(xmlInfo);
				// GetAttributes tells a directory from a file, since the Exists checks above
				// accept either.
				if ((attributes & FileAttributes.Directory) == FileAttributes.Directory)
				{
					// input is an existing directory          
					coDir = xmlInfo;
					// A directory input lists only files matching *.xml, searching sub-directories
					// too when includeSubDirs is set.
					string searchPattern = "*.xml";
                
                    coFiles = Directory.GetFiles(coDir, searchPattern, recursiveSearchFlags);
					log = "Directory '"+xmlInfo+"' ("+coFiles.GetLength(0)+" XML files)";
					COImport.COLogger.Instance.Log(log);
					foreach (string xmlFile in coFiles)
					{
						COImport.COLogger.Instance.Log(getCOFileInfo(xmlFile));
					}
				}
				else
				{
					// input is an existing file
					coFile = xmlInfo;
					string xmlFile = coFile;
                    
                    // A single file becomes a one-element list, so the import loop handles every
                    // input the same way.
                    coFiles = new string[] {xmlFile};
					log = "Single file '"+xmlFile+"'";
					COImport.COLogger.Instance.Log(log);
					COImport.COLogger.Instance.Log(getCOFileInfo(xmlFile));
				}
			}
			else
			{
				// Returning false leaves coFiles unchanged, and Main logs error as fatal.
				error = "File or directory '"+xmlInfo+"' not found";
				return false;
			}

			return true;
		}
		///<summary>
		/// execute unit tests
		///</summary>
		private bool unitTests()
		{
			bool validate = false;

			// Connects with a fixed user name and password rather than the parameterless Connect
			// used by initializeImportManager.
			if (!COImportManager.COImportManager.Instance.Initialize())
				return false;

			if (!COImportManager.COImportManager.Instance.Connect("admin", "admin"))
				return false;

			if (!COImportManager.COImportManager.Instance.SetProjectId(projectId, true))
				return false;

			// Main does not call checkXMLFilesOrDir for UnitTests, so coFiles is null there. Only
			// a file named with -file or +file is parsed and imported.
			if (coFiles == null && coFile != "")
			{
				if (!COImportManager.COImportManager.Instance.Parse(coFile, validate))
					return false;

				if (!COImportManager.COImportManager.Instance.Import())
					return false;
			}
			else if (coFiles != null)
			{
				// Stops at the first file whose parse or import fails.
				foreach (string xmlFile in coFiles)
				{
					if (!COImportManager.COImportManager.Instance.Parse(xmlFile, validate))
						return false;

					if (!COImportManager.COImportManager.Instance.Import())
						return false;
				}
			}
			else
			{
				string message = "No file(s) found";
				COImport.COLogger.Instance.Warning(message);
				return false;
			}	

			// Reached only when every preceding step succeeded.
			COImportManager.COImportManager.Instance.Terminate();
		
			return true;
		}

		///<summary>
		/// method executes specified change order server method
		///</summary>
		private bool executeServerMethod(COLoader.CallType call)
		{
			bool success = false;

			if (!initializeImportManager(projectId))
				return false;

			// The calc model id and the XML file are passed to the import manager only when they
			// were given on the command line.
			if (psId != "")
			{
				COImportManager.COImportManager.Instance.SetCalcModelId(psId, true);
			}

			if (coFile != "")
			{
				COImportManager.COImportManager.Instance.SetXMLFile(coFile, true);
			}

			// Main passes InvalidateAll or DeleteInvalid here; for any other value success stays
			// false.
			if (call == COLoader.CallType.InvalidateAll)
			{
				success = COImportManager.COImportManager.Instance.InvalidateAllChangeOrders();
			}
			else if (call == COLoader.CallType.DeleteInvalid)
			{
				success = COImportManager.COImportManager.Instance.DeleteInvalidChangeOrders();
			}
			
		    // Commit runs after either server method, whatever its result.
		    COImportManager.COImportManager.Instance.Commit();			

			return success;
		}

		private bool analyzeXMLFiles(string[] xmlFiles)
		{
			bool trace = false;
			// Parser tracing is enabled when the logger's 'xml' trace category is active.
			if (COImport.COLogger.Instance.GetTrace("xml"))
			{
				trace = true;
			}

			int nOfErrors = 0;
			string status;
			// Each file goes through the same checks as in importXMLFiles, but a parsed file is
			// only dumped and never imported. Check failures become warnings and are not counted
			// as errors.
			foreach (string xmlFile in xmlFiles)
			{
				status = "";
				COXMLReader.COFileChecker xmlChecker = new COXMLReader.COFileChecker(xmlFile);
				if (xmlChecker.Exists())
				{
					if (xmlChecker.IsXMLFile())
					{
						if (xmlChecker.IsValidChangeOrderXMLFile())
						{
							string message;
							if (xmlChecker.IsEncrypted())
							{
								message = "Importing change order XML file (binary) '"+xmlFile+"' ("+xmlChecker.GetDescription()+")...";
							}
							else
							{
								message = "Importing change order XML file '"+xmlFile+"'...";
							}
							COImport.COLogger.Instance.Log(message);
							
							message = "...done";
							// parse turns an XML exception into a logged critical error and a
							// false result.
							bool ok = parse(xmlFile, trace);
							if (ok)
							{
								COImportManager.COImportManager.Instance.Dump();
							}
							else
							{
								message = "...done";
								// Failed parses are counted, and the method returns true only when
								// none failed.
								nOfErrors++;
							}
							COImport.COLogger.Instance.Log(message);
						}
						else
						{
							status = "File '"+xmlFile+"' is not a valid change order XML file";
						}
					}
					else
					{
						status = "File '"+xmlFile+"' skipped";
					}
				}
				else
				{
					status = "File '"+xmlFile+"' not found";
				}
				if (status != "")
				{
					COImport.COLogger.Instance.Warning(status);
				}
				// as in importXMLFiles: each file's dump lists only its own change orders
				COImportManager.COImportManager.Instance.ResetCOInfo();
			}
			
			if (nOfErrors == 0)
			{
				return true;
			}
			else
			{
				return false;
			}
		}

		
		/// <summary>
		/// parse one file; a file that is not well-formed XML is reported as an error and not imported
		/// </summary>
		private bool parse(string xmlFile, bool trace)
		{
			try
			{
				// Only XmlException is caught; any other exception from Parse propagates to the
				// caller.
				return COImportManager.COImportManager.Instance.Parse(xmlFile, trace);
			}
			catch (System.Xml.XmlException x)
			{
				COImport.COLogger.Instance.CriticalError("File '"+xmlFile+"' caused XML exception '"+x.Message+"'");
				return false;
			}
		}

		private bool initializeImportManager(string projectId)
		{
			// The steps short-circuit: Connect is tried only after Initialize succeeds, and the
			// project is set only after the login succeeds.
			if (!COImportManager.COImportManager.Instance.Initialize())
				return false;

			// A failed login ends the run with the error exit code.
			if (!COImportManager.COImportManager.Instance.Connect())
			{
				COImport.COLogger.Instance.FatalError("Login to Manufacturing Hub database failed");
				return false;
			}

			// The result of SetProjectId becomes the overall result.
			return COImportManager.COImportManager.Instance.SetProjectId(projectId, true);
		}
		
		/// <summary>
		/// run import of change orders from XML files
		/// </summary>
		private bool importXMLFiles(string[] xmlFiles)
		{
			bool trace = false;
			if (COImport.COLogger.Instance.GetTrace("xml"))
			{
				trace = true;
			}

			// A null list counts as success with nothing to do.
			if (xmlFiles == null)
				return true;

			int nOfErrors = 0;
			string status;
			// For each file: existence, XML and change-order checks, then SetXMLFile, parse and
			// Import, each step running only after the previous one succeeded. For example, a
			// failed Import logs '...done with errors' and increments nOfErrors.
			foreach (string xmlFile in xmlFiles)
			{
				status = "";
				COXMLReader.COFileChecker xmlChecker = new COXMLReader.COFileChecker(xmlFile);
				if (xmlChecker.Exists())
				{
					if (xmlChecker.IsXMLFile())
					{
						if (xmlChecker.IsValidChangeOrderXMLFile())
						{
							string message;
							if (xmlChecker.IsEncrypted())
							{
								message = "Importing change order XML file (binary) '"+xmlFile+"' ("+xmlChecker.GetDescription()+")...";
							}
							else
							{
								message = "Importing change order XML file '"+xmlFile+"'...";
							}
							COImport.COLogger.Instance.Log(message);
							
							message = "...done";
							bool ok = COImportManager.COImportManager.Instance.SetXMLFile(xmlFile, true);
							if (ok)
							{
								ok = parse(xmlFile, trace);
								if (ok)
								{
									ok = COImportManager.COImportManager.Instance.Import();
								}

								if (!ok)
								{
									message = "...done with errors";
									nOfErrors++;
								}
							}
							else
							{
								message = "...done with errors";
								nOfErrors++;
							}
							
							COImport.COLogger.Instance.Log(message);
						}
						else
						{
							status = "File '"+xmlFile+"' is not a valid change order XML file";
						}
					}
					else
					{
						// Files that exist but are not XML are skipped with a warning.
						status = "File '"+xmlFile+"' skipped";
					}
				}
				else
				{
					status = "File '"+xmlFile+"' not found";
				}
				if (status != "")
				{
					COImport.COLogger.Instance.Warning(status);
				}
				// Reset after every file, including skipped ones, so change order info from one
				// file does not carry over to the next.
				COImportManager.COImportManager.Instance.ResetCOInfo();
			}

			if (nOfErrors == 0)
			{
				return true;
			}
			else
			{
				return false;
			}
		}

		/// <summary>
		/// run import of change orders from unchecked XML file
		/// </summary>
		private bool importXMLFileWithoutChecks(string xmlFile)
		{
			bool trace = false;
			if (COImport.COLogger.Instance.GetTrace("xml"))
			{
				trace = true;
			}

			// An empty file name means there is nothing to import and counts as success.
			if (xmlFile == "")
				return true;

			int nOfErrors = 0;
			string status = "";
           
			status = "Importing unchecked file '"+xmlFile+"'...";
			COImport.COLogger.Instance.Log(status);
		
			status = "...done";
			
			// Unlike the checked path, SetXMLFile gets false here. Parse is called directly, so an
			// XmlException is not turned into a logged error by parse.
			if (COImportManager.COImportManager.Instance.SetXMLFile(xmlFile,false))
			{
				bool ok = COImportManager.COImportManager.Instance.Parse(xmlFile, trace);
				if (ok)
				{
					ok = COImportManager.COImportManager.Instance.Import();
				}
				// nOfErrors is at most one, since only this single file is handled.
				if (!ok)
				{
					status = "...done with errors";
					nOfErrors = 1;
				}
			}
			
			COImport.COLogger.Instance.Log(status);

			if (nOfErrors == 0)
			{
				return true;
			}
			else
			{
				return false;
			}
		}

	
		/// <summary>
		/// evaluate file/folder information
		/// </summary>
		private string getCOFileInfo(string xmlFile)
		{
			string xmlFileInfo="";
			try
			{
				// Produces one descriptive line per file, using the same check order as the import
				// loop. Any exception from the checker becomes the message instead, so listing
				// files does not abort checkXMLFilesOrDir.
				COXMLReader.COFileChecker xmlChecker = new COXMLReader.COFileChecker(xmlFile);
				if (xmlChecker.Exists())
				{
					if (xmlChecker.IsXMLFile())
					{
						if (xmlChecker.IsValidChangeOrderXMLFile())
						{
							if (xmlChecker.IsEncrypted())
							{
								xmlFileInfo = "Change order XML file (binary) '"+xmlFile+"' ("+xmlChecker.GetDescription()+")";
							}
							else
							{
								xmlFileInfo = "Change order XML file '"+xmlFile+"'";
							}
						}
						else
						{
							xmlFileInfo = "File '"+xmlFile+"' is not a valid change order XML file";
						}
					}
					else
					{
						xmlFileInfo = "File '"+xmlFile+"' skipped";
					}
				}
				else
				{
					xmlFileInfo = "File '"+xmlFile+"' not found";
				}
			}
			catch (System.Xml.XmlException x)
			{
				xmlFileInfo = "File '"+xmlFile+"' caused XML exception '"+x.Message+"'";
			}
			catch (System.Exception x)
			{
				xmlFileInfo = "File '"+xmlFile+"' caused exception '"+x.Message+"'";
			}
			return xmlFileInfo;
		}
		
		///<summary>
		/// print usage information
		///
		///        COLoader
		///            -co &lt;file|search pattern|directory&gt;   Import XML change order file(s)
		///            +co &lt;file|search pattern|directory&gt;   Import XML change order files including sub directories
		///            -directory &lt;folder&gt;        Import XML change order files from the specified directory
		///            +directory &lt;folder&gt;        Import XML change order files from the specified directory including sub directories
		///            -file &lt;file&gt;               Import file as XML change order file
		///            [-project &lt;id&gt;]            Specify Project ID
		///            -deleteinvalid             Delete all invalid CATComm change orders from CATComm VPM
		///            -invalidateall             Invalidate all CATComm change orders from CATComm VPM
		///            -noservermethods           Do not call CATComm VPM server methods (deleteinvalid and invalidateall)
		///            -log &lt;file&gt;                Use specified log file
		///            -nolog                     Do not use a log file
		///            [-analyze]                 Analyze mode only - don't import data into CATComm VPM
		///            [-test]                    Test mode only - perform test import
		///            -version                   Print Version info
		///            -usage                     Print regular usage info
		///            +usage                     Print extended usage info
		///</summary>	
		private void showHelp(COLoader.InfoType usage)
		{
			string text;
			// Each branch builds one text block and writes it with LogNoTime.
			if (usage == COLoader.InfoType.RegularUsage)
			{
				text = "COLoader\n";
				text += "    -co <file|directory|pattern>    import XML change order file(s)\n";
				text += "    -file <file>                    import a single XML change order file\n";
				text += "    -dir[ectory] <folder>           import XML change order files from the specified directory\n";
				text += "\n";
				text += "    -project <id>                   specify project\n";
				text += "\n";
				text += "    -invalidateall                  only invalidate all change orders\n";
				text += "    -deleteinvalid                  only delete all invalid change orders\n";
				text += "    -skipservermethods              skip server methods 'invalidateall' and 'deleteinvalid'\n";
				text += "    -nocommit                       skip final commit\n";
				text += "\n";
				text += "    -log <file>                     specify log file\n";
				text += "    -nolog                          suppress log\n";
				text += "\n";
				text += "    -version                        print version information\n";
				text += "    -usage                          print this usage info";
				COImport.COLogger.Instance.LogNoTime(text);
			}
			else if (usage == COLoader.InfoType.ExtendedUsage)
			{
				// Extended usage adds +co, +dir, the product specification aliases, -analyze and
				// -test to the regular list.
				text = "COLoader\n";
				text += "    -co <file|directory|pattern>    import XML change order file(s)\n";
				text += "    +co <file|pattern>              import XML change order file(s), including sub-directories\n";
				text += "    -file <file>                    import a single XML change order file\n";
				text += "    -dir[ectory] <folder>           import XML change order files from the specified directory\n";
				text += "    +dir[ectory] <folder>           import XML change order files from the specified directory, including sub-directories\n";
				text += "\n";
				text += "    -project <id>                   specify project\n";
				text += "    -ps | -prodspec                 specify product specification\n";
				text += "    -cm | -calcmodel                specify product specification\n";
				text += "\n";
				text += "\n";
				text += "    -invalidateall                  only invalidate all change orders\n";
				text += "    -deleteinvalid                  only delete all invalid change orders\n";
				text += "    -skipservermethods              skip server methods 'invalidateall' and 'deleteinvalid'\n";
				text += "    -nocommit                       skip final commit\n";
				text += "\n";
				text += "    -log <file>                     specify log file\n";
				text += "    -nolog                          suppress log\n";
				text += "\n";
				text += "    -analyze                        analyze mode, do not perform import\n";
				text += "    -test                           test mode, perform unit test imports\n";
				text += "\n";
				text += "    -version                        print version information\n";
				text += "    -usage                          print usage info\n";
				text += "    +usage                          print this extended usage info";
				COImport.COLogger.Instance.LogNoTime(text);
			}
			else if (usage == COLoader.InfoType.Version)
			{
				// Version output also reads the executable's creation and last-write times. Each
				// of these lines is left out when its file time cannot be read.
				text = "    version         "+EPVersion.EPVersionInfo.getMajorMinor()+"\n";

				Process process = Process.GetCurrentProcess();
				ProcessModule module = process.MainModule;
				text += "    file            "+module.FileName+"\n";

				try
				{
					DateTime ctimestamp = File.GetCreationTime(module.FileName);
					text +="    time stamp      "+ctimestamp.ToString()+"\n";
				}
				catch
				{}

				try
				{
					DateTime btimestamp = File.GetLastWriteTime(module.FileName);
					text +="    build time      "+btimestamp.ToString()+"\n";
				}
				catch
				{}

				text += "    current time    " + DateTime.Now + "\n";

				text += "    build info      ";
				text += "release "+EPVersion.EPVersionInfo.getRelease();
				text += ", build "+EPVersion.EPVersionInfo.getBuildInfo();
				text += ", date "+EPVersion.EPVersionInfo.getDate()+"-"+EPVersion.EPVersionInfo.getTime();

				COImport.COLogger.Instance.LogNoTime(text);
			}
			else if (usage == COLoader.InfoType.HelpAndSupport)
			{
				// Prints the fixed support contact block.
				text = "    contact         SELVETO GmbH\n";
				text = text+"                    Examplestrasse 1\n";
				text = text+"                    D-00000 Sampletown, Germany\n\n";

				text = text+"    phone           +49-(0)000-00000-400\n";
				text = text+"    fax             +49-(0)000-00000-597\n\n";

				text = text+"    web             www.selveto.example\n";
				text = text+"    eMail           support@selveto.example";

				COImport.COLogger.Instance.LogNoTime(text);
			}
		}
	}
}
