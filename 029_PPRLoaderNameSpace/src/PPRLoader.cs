/*
 * Works out which external import program should handle a set of command-line options and runs it
 * as a child process, passing along the same arguments. Main first reads the registry switch for
 * console output and whether this executable's name ends in "64.exe". It then calls
 * getCommandLine, which fills the xmlFile, importType and installDir fields and rebuilds one
 * argument string. Finally, load checks the XML file, reads its version UUID, and picks a loader
 * method. Each loader method starts an executable from installDir, waits for it to finish, and
 * returns its exit code as the program's exit code.
 */
using System;
using System.Collections.Generic;
using System.Linq ;

using PPRXMLFileCheckerNameSpace;

using Microsoft.Win32;

using System.Diagnostics;

namespace PPRLoaderNameSpace
{
    /// <summary>
    /// The fields are shared instance state: getCommandLine writes them and every later step reads
    /// them, so it must run before load.
    /// </summary>
    class PPRLoader
    {
        /// <summary>
        /// Path given after an XML option; getXMLFile clears it to "" when the file does not exist.
        /// </summary>
        private string xmlFile;
        /// <summary>
        /// Stored from "-project" but only read back by getProjectId.
        /// </summary>
        private string projectId;
        /// <summary>
        /// Holds one of "Unknown", "VPM", "ENOVIA", "ABF", "CO", "Usage" or "Daemon"; load chooses
        /// the child program from it.
        /// </summary>
        private string importType;
        /// <summary>
        /// Directory that invokeProcess combines with each child program name.
        /// </summary>
        private string installDir;
        /// <summary>
        /// Set from PPRXMLFileChecker.IsEncrypted and only used to print "binary" or "ascii"
        /// format.
        /// </summary>
        private bool encrypted;
        /// <summary>
        /// Set by getXMLFile or getVersionUUID; once true, load starts no child process and returns
        /// 1.
        /// </summary>
        private bool sawErrors;
        /// <summary>
        /// Chooses the "64" variants of the child executables and the daemon's "..\bin" path.
        /// </summary>
        private bool is64bit;
        /// <summary>
        /// When false, the progress and timing messages are skipped, but errors and results are
        /// still written.
        /// </summary>
        private bool WriteToConsole;

        /// <summary>
        /// These five version UUIDs mark a V5 export; getVersionUUID treats any other non-empty
        /// UUID as VPM.
        /// </summary>
        private const string R15_UUID = "6bde1d830001dd38418f34aa0001f125";
        private const string R16_UUID = "8386270c000007f04242c552000b2a72";
        private const string R16F_UUID = "8392966a0000439d42bbf22a00031b01";
        private const string R17_UUID = "0000000000000d5443e86d8a000003c7";
        private const string R17F_UUID = "0000000000000d5443e86d98000003c8";

        private PPRLoader()
        {
            // Fields start empty or "Unknown" so that getVersionUUID can tell that no import type
            // was forced by an option.
            xmlFile = "";
            projectId = "";
            importType = "Unknown";
            installDir = "";
            encrypted = false;
            sawErrors = false;
            is64bit = false;
            WriteToConsole = true;
        }
        

        [STAThread]
        public static int Main(string[] args)
        {
            PPRLoader Loader = new PPRLoader();
            
            Process proc = Process.GetCurrentProcess();
            ProcessModule mod = proc.MainModule;
            
            // A module path such as "...\PPRLoader64.exe" sets the 64-bit mode;
            // "...\PPRLoader.exe" leaves it off.
            if (mod.FileName.EndsWith("64.exe"))
            {
                Loader.is64bit = true;
            }

            // check registry value writetoconsole
            const string registryPath = @"HKEY_CURRENT_USER\SOFTWARE\SELVETO\torlatec\PPRLoader\PCS\";

            // Convert.ToString turns a missing value or key into "", which keeps console output
            // on; only the exact lowercase strings "0", "false" or "no" turn it off.
            string val = Convert.ToString(Registry.GetValue(registryPath, "writetoconsole", ""));
            if ( (val == "0") || (val == "false") || (val == "no") )
            {
                Loader.WriteToConsole = false;
            }

            // Must run before load, because it sets installDir, xmlFile and importType as a side
            // effect.
            string commandLine = Loader.getCommandLine(args);

            if (Loader.WriteToConsole)
            {
                string toWrite;

                if (Loader.is64bit)
                {
                    toWrite = "PPRLoader64 (64bit) ";
                }
                else
                {
                    toWrite = "PPRLoader ";
                }
                toWrite += commandLine;
                toWrite += "\n";

                Console.Write(toWrite);
            }

            // The returned code becomes the process exit code: the child's exit code, 0 for usage,
            // or 1 after detection errors or a failed start.
            int exitCode = Loader.load(commandLine);

            return exitCode;
        }

        /// <summary>
        /// The order of the branches decides priority: "-daemon" or a usage option wins even when
        /// an XML file was given, and the empty-XML case is tested before any import type.
        /// </summary>
        private int load(string commandLine)
        {
            int exitCode = 0;

            // This local copy shadows the field, but both hold the same value after getXMLFile
            // returns.
            string xmlFile = getXMLFile();

            if (!sawErrors)
            {
                // Can set sawErrors and can change importType from "Unknown" to "ENOVIA" or "VPM".
                getVersionUUID(xmlFile);
            }

            if (!sawErrors)
            {
                if (importType.Equals("Daemon"))
                {
                    exitCode = invokeDaemon(commandLine);

                } else if (importType.Equals("Usage"))
                {
                    Console.Write("Please use LCALoader/VPMLoader directly to retrieve usage information.\n");

                    exitCode = 0;
                } else if (xmlFile.Equals(""))
                {
                    // Reached when no XML option was given, so the whole argument string goes to
                    // VPMLoader unchanged.
                    exitCode = invokeSpecials(commandLine);
                } else if (importType.Equals("VPM"))
                {
                    exitCode = loadVPMV4Data(commandLine);
                } else if (importType.Equals("ABF"))
                {
                    exitCode = loadENOVIAV5ABFData(commandLine);
                } else if (importType.Equals("CO"))
                {
                    exitCode = loadENOVIAV5COData(commandLine);
                } else
                {
                    // Handles "ENOVIA", and also "Unknown", which stays when the file's UUID came
                    // back empty.
                    exitCode = loadENOVIAV5Data(commandLine);
                }
            }
            else
            {
                Console.Write("Exiting.\n");
                exitCode = 1;
            }
            return exitCode;
        }

        /// <summary>
        /// Each loader method follows the same pattern: it echoes the command line with the
        /// lowercase tool name, picks the 32- or 64-bit executable, runs it with invokeProcess, and
        /// prints a final done line.
        /// </summary>
        private int loadVPMV4Data(string commandLine)
        {
            string str;

            if (WriteToConsole )
            {
                str = "Invoking VPM V4 import (vpmloader";
                if (is64bit)
                {
                    str += "64 ";
                }
                else
                {
                    str += " ";
                }
                str += commandLine;
                str += " )...\n";
                
                Console.Write(str);
            }

            string applName = "VPMLoader";
            if (is64bit)
            {
                applName = "VPMLoader64";
            }
            int exitCode = invokeProcess(applName, commandLine, "Import");

            done(exitCode);

            return exitCode;
        }

        private int loadENOVIAV5Data(string commandLine)
        {
            string str;

            if (WriteToConsole)
            {
                str = "Invoking ENOVIA VPM V5 import (lcaloader";
                if (is64bit)
                {
                    str += "64 ";
                }
                else
                {
                    str += " ";
                }
                str += commandLine;
                str += ")...\n";
                
                Console.Write(str);
            }

            string applName = "LCALoader";
            if (is64bit)
            {
                applName = "LCALoader64";
            }
            int exitCode = invokeProcess(applName, commandLine, "Import");

            done(exitCode);

            return exitCode;
        }

        /// <summary>
        /// The ABF import runs the same LCALoader executable as the plain V5 import; only the
        /// console text differs.
        /// </summary>
        private int loadENOVIAV5ABFData(string commandLine)
        {
            string str;

            if (WriteToConsole)
            {
                str = "Invoking ENOVIA VPM V5 ABF import (lcaloader";
                if (is64bit)
                {
                    str += "64 ";
                }
                else
                {
                    str += " ";
                }
                str += commandLine;
                str += ")...\n";

                Console.Write(str);
            }

            string applName = "LCALoader";
            if (is64bit)
            {
                applName = "LCALoader64";
            }
            int exitCode = invokeProcess(applName, commandLine, "Import");

            done(exitCode);

            return exitCode;
        }

        /// <summary>
        /// Change-order imports run a separate COLoader executable.
        /// </summary>
        private int loadENOVIAV5COData(string commandLine)
        {
            string str;

            if (WriteToConsole)
            {
                str = "Invoking ENOVIA VPM V5 Change Order import (coloader";
                if (is64bit)
                {
                    str += "64 ";
                }
                else
                {
                    str += " ";
                }
                str += commandLine;
                str += ")...\n";

                Console.Write(str);
            }

            string applName = "COLoader";
            if (is64bit)
            {
                applName = "COLoader64";
            }
            int exitCode = invokeProcess(applName, commandLine, "Import");

            done(exitCode);

            return exitCode;
        }

        /// <summary>
        /// Runs when no XML file was named, passing commands other than imports through to
        /// VPMLoader.
        /// </summary>
        private int invokeSpecials(string commandLine)
        {
            string str;

            if (WriteToConsole )
            {
                str = "Invoking additional command (through vpmloader";
                if (is64bit)
                {
                    str += "64 ";
                }
                else
                {
                    str += " ";
                }
                str += commandLine;
                str += ")...\n";
                
                Console.Write(str);
            }

            string applName = "VPMLoader";
            if (is64bit)
            {
                applName = "VPMLoader64";
            }
            int exitCode = invokeProcess(applName, commandLine, "Import");

            done(exitCode);

            return exitCode;
        }

        private int invokeDaemon(string commandLine)
        {
            if (WriteToConsole)
            {
                string str = "Invoking daemon/listener (";
                str += commandLine;
                str += ")...\n";
                
                Console.Write(str);
            }

            string applName = "PPRDaemon";
            if (is64bit)
            {
                // invokeProcess joins this with installDir, so the 64-bit daemon is found in a
                // "bin" folder next to the install folder, for example
                // "C:\x\tools\..\bin\PPRDaemon.exe".
                applName = @"..\bin\PPRDaemon";
            }

            int exitCode = invokeProcess(applName, commandLine, "Import");

            done(exitCode);

            return exitCode;
        }


        /* Collect the command line arguments and remember the options 
           that select the XML file, the project and the import type.
         */
        private string getCommandLine( string[] arguments )
        {
            // get install directory of this loader
            // The install directory is the executable's full path minus its module name and the
            // separating backslash. For example, "C:\tools\PPRLoader.exe" (22 chars) minus
            // "PPRLoader.exe" (13 chars) plus one gives 22 - 14 = 8, so "C:\tools". If the path
            // does not end with the module name, "." is used instead.
            // The entry assembly's path (under Mono MainModule is the runtime, not this program).
            string exePath = System.Reflection.Assembly.GetEntryAssembly().Location;
            // Path.GetFileName gives the last path segment, which is the module name the length
            // arithmetic below subtracts.
            string fileName = System.IO.Path.GetFileName(exePath);

            int len = exePath.Length;
            int nlen = fileName.Length;
            int dirlen = len - (nlen+1);

            if( exePath.EndsWith(fileName) == true )
            {
                installDir = exePath.Substring(0, dirlen);
            }
            else 
            {
                installDir = ".";
            }

            // command line arguments
            string commandLine = "";

            importType = "Unknown";

            // Options are matched exactly and case-sensitively. When an option is repeated, the
            // last one wins, so "+vpm a.xml -usage" ends with importType "Usage".
            for (int i = 0; i < arguments.Length; i++)
            {
                // Every argument is copied into the new command line, either as given or rewritten
                // below. An option's value is not skipped: it is tested again as a token on the
                // next pass and appended there.
                string AdditionalToken = arguments[ i ];

                if (i != 0) 
                {
                    commandLine += " ";
                }

                // "-vpm" and "-lca" only set the file path, so the file's UUID still decides the
                // import type.
                if (arguments[i].Equals("-vpm") && (i + 1 < arguments.Length) )
                {
                    
                    xmlFile = arguments[i + 1];

                }
                else if (arguments[i].Equals("-lca") && (i + 1 < arguments.Length))
                {

                    xmlFile = arguments[i + 1];

                }
                else if (arguments[i].Equals("+vpm") && (i + 1 < arguments.Length))
                {
                    xmlFile = arguments[i + 1];
                    importType = "VPM";
                    // The "+" forms force the import type and are passed on as their "-" forms, so
                    // "+vpm f.xml" becomes "-vpm f.xml".
                    AdditionalToken = "-vpm";

                }
                else if (arguments[i].Equals("+lca") && (i + 1 < arguments.Length))
                {
                    xmlFile = arguments[i + 1];
                    importType = "ENOVIA";
                    AdditionalToken = "-lca";

                }
                else if (arguments[i].Equals("-abf") && (i + 1 < arguments.Length))
                {
                    xmlFile = arguments[i + 1];
                    importType = "ABF";

                }
                else if (arguments[i].Equals("-co") && (i + 1 < arguments.Length))
                {
                    xmlFile = arguments[i + 1];
                    importType = "CO";

                }
                else if (arguments[i].Equals("-project") && (i + 1 < arguments.Length))
                {
                    projectId = arguments[i + 1];

                }
                else if (arguments[i].Equals("-usage") || arguments[i].Equals("+usage") || arguments[i].Equals("-help"))
                {
                    importType = "Usage";

                }
                else if (arguments[i].Equals("-daemon"))
                {
                    importType = "Daemon";
                }

                // Arguments that contain spaces are wrapped in double quotes, so "C:\my
                // data\f.xml" stays a single argument for the child process.
                if (AdditionalToken.Contains(" "))
                {
                    string toAppend = AdditionalToken;
                    AdditionalToken = "\"";
                    AdditionalToken += toAppend;
                    AdditionalToken += "\"";
                }
                commandLine += AdditionalToken;
            }

            return commandLine;
        }

        /// <summary>
        /// Returns "" both when no XML option was given and when the file is missing; only the
        /// missing case sets sawErrors.
        /// </summary>
        private string getXMLFile()
        {
            if (!this.xmlFile.Equals(""))
            {
                // The existence check runs before the version check, so an absent file never
                // reaches PPRXMLFileChecker.
                if (!System.IO.File.Exists(this.xmlFile))
                {
                    sawErrors = true;
                    string str = "XML export file \"";
                    str += this.xmlFile;
                    str += "\" not found...\n";
                    Console.Write(str);
                    
                    this.xmlFile = "";
                }                
            }
            return this.xmlFile;
        }

        private string getProjectId()
        {
            return this.projectId;
        }

        /** Get the UUID of the XML export file version 
         
            List of known UUIDs
            UUID        CATIA Version
            =====       ==============
            
            6bde1d830001dd38418f34aa0001f125 -- DPM 5.15


        
        */

        private string getVersionUUID(string xmlFile)
        {
            // Returns the UUID, or "" for an empty path or after a checker exception. load does
            // not use the return value; it relies on the importType and sawErrors side effects.
            string versionUUID = "";

            if (xmlFile.Equals(""))
            {
                return versionUUID;
            }
            try
            {
                versionUUID = PPRXMLFileChecker.GetVersionUuid(xmlFile);
                encrypted = PPRXMLFileChecker.IsEncrypted(xmlFile);
            }
            catch
            {
                // Any exception from either checker call is swallowed and becomes sawErrors, which
                // makes load print "Exiting." and return 1.
                sawErrors = true;
            }

            if (!sawErrors)
            {
                string str;

                if (WriteToConsole)
                {
                    str = "XML export file version UUID is '";
                    str += versionUUID;
                    str += "'.\n";
                    
                    Console.Write(str);
                }

                string suggestedImportType = "";

                if (versionUUID.Equals(R15_UUID) || versionUUID.Equals(R16_UUID) || versionUUID.Equals(R16F_UUID) || versionUUID.Equals(R17_UUID) || versionUUID.Equals(R17F_UUID))
                {
                    // The UUID only fills in a type that no option has set. For example, "-abf
                    // f.xml" keeps "ABF" even when the file has a V5 UUID.
                    if (importType.Equals("") || importType.Equals("Unknown"))
                    {
                        importType = "ENOVIA";
                        suggestedImportType = "V5 ";
                    }

                }
                else if (!versionUUID.Equals("") )
                {
                    if (importType.Equals("") || importType.Equals("Unknown"))
                    {
                        importType = "VPM";
                        suggestedImportType = "V4 ";
                    }
                    // fallback to VPM
                }

                if (WriteToConsole)
                {
                    // For example, a V5 UUID with no forced type prints "ENOVIA V5 XML export file
                    // is in ascii format.".
                    str = importType + " " + suggestedImportType + "XML export file is ";
                    if (encrypted)
                    {
                        str += "in binary format";
                    }
                    else
                    {
                        str += "in ascii format";
                    }
                    str += ".\n";
                    Console.Write(str);
                }

            }
            else
            {
                string str = "Errors occurred during detection of Version UUID of XML export file ";

                str += xmlFile;
                str += ")...\n";
                Console.Write(str);
            }
            return versionUUID;
        }

        /// <summary>
        /// Callers pass the rebuilt command line unchanged as the child's arguments. The task text
        /// only labels the messages.
        /// </summary>
        private int invokeProcess(string application, string commandLine, string task)
        {
            int exitCode = 0;

            // Application names get the .exe extension and are resolved relative to
            // installDir. The 64-bit daemon is a relative path that goes up out of that directory.
            string applName = System.IO.Path.Combine(installDir, application + ".exe");

            // launch application
            Process proc = new Process();
            // With shell execute off, FileName is launched directly as the path built above and is
            // not looked up through file associations.
            proc.StartInfo.UseShellExecute = false;
            proc.StartInfo.RedirectStandardOutput = false;
            proc.StartInfo.FileName = applName;
            proc.StartInfo.Arguments = commandLine;

            try
            {
                proc.Start();
            }
            catch (Exception ex)
            {
                Console.Write(task + " could not start '" + applName + "' (" + ex.Message + ").\n");
                // A start failure returns 1 without waiting. The caller still calls done(1), which
                // prints "...Done with errors".
                return 1;
            }
            // StartTime can only be read after a successful Start.
            DateTime start = proc.StartTime;

            string msg;
            if (WriteToConsole)
            {
                msg = task;
                msg += " started at ";
                msg += start.ToString();
                msg += ".\n";
                Console.Write(msg);
            }
            // This blocks with no timeout until the child exits, so a child that never exits keeps
            // this loader running.
            proc.WaitForExit();

            // just in case it is too fast
            System.Threading.Thread.Sleep(1000);

            DateTime stop = proc.ExitTime;
            // For example, a start at 10:00:00 and an exit at 10:00:05 give a duration printed as
            // "00:00:05".
            TimeSpan duration = stop - start;
            if (WriteToConsole)
            {
                msg = task;
                msg += " ended at ";
                msg += stop.ToString();
                msg += ".\n";
                Console.Write(msg);
                msg = "Duration ";
                msg += duration.ToString();
                msg += ".\n";
                Console.Write(msg);
            }

            // ExitCode and ExitTime are read before Close, because Close releases the process
            // information they come from.
            exitCode = proc.ExitCode;
            proc.Close();

            // The result line is printed whether or not console output is enabled, for example
            // "Import done with errors (exitcode=2).".
            msg = task;
            if (exitCode == 0)
            {
                msg+= " done without errors.\n";
            }
            else
            {
                msg += " done with errors (exitcode=";
                msg += exitCode;
                msg += ").\n";
            }
            Console.Write( msg );

            return exitCode;
        }

        /// <summary>
        /// Prints the closing line for the caller's step; like the result line, it ignores
        /// WriteToConsole.
        /// </summary>
        private void done(int exitcode)
        {
            if (exitcode == 0)
            {
                Console.Write("...Done\n");
            }
            else
            {
                Console.Write("...Done with errors\n");
            }
        }
    }
}
