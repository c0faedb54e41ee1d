/*
 * Provides one process-wide logger that writes each accepted line to the console and, once
 * Initialize has opened a file, to that file as well. Every output method compares its own
 * severity with the configured TraceLevel and returns early when the configured level is higher.
 * Warning, CriticalError and FatalError also update the counters and last-error text that
 * SawWarnings, SawErrors and GetLastError report. Initialize must run before any line reaches the
 * file, and Terminate flushes and closes it; lines logged before Initialize or after Terminate go
 * to the console only.
 */
using System;
using System.IO;

namespace COImport
{
    public sealed class COLogger
    {
        private string m_logFile = "";
        private bool m_bRepairNewLines = true;
        /// <summary>
        /// Lower-cased by the DebugCategories setter and searched as a plain substring by GetTrace
        /// and GetDebug.
        /// </summary>
        private string m_debugCategories = "";
        /// <summary>
        /// Set by SetNoTime and not cleared anywhere in this class, so once set, every later Log
        /// line carries fixed placeholder text instead of the clock.
        /// </summary>
        private bool m_bNoTime = false;
        public COLogger() {  }

        private StreamWriter m_logStream = null;
        /// <summary>
        /// Ordered from most to least verbose, and a line is written when its level is greater than
        /// or equal to the configured one: with Warning (1) configured, Info (0) is dropped and
        /// Critical (2) is kept.
        /// </summary>
        public enum TraceLevelType
        {
            Debug = -2,
            Trace = -1,
            Info  = 0,
            Warning = 1,
            Critical = 2,
            Fatal = 3
        }

        private TraceLevelType m_traceLevel = TraceLevelType.Info;
        /// <summary>
        /// These counts change only when the matching call actually logs, so messages that the
        /// level filters out never count as seen.
        /// </summary>
        private int m_warnings = 0;
        private int m_criticalErrors = 0;
        private bool m_fatalErrors = false;

        public class ComErrors
        {
            public const string E_SIMPLE_RELATIONSHIP_ALREADY_EXISTS = "0x8004085E";
        }

        private class LoggerInstance
        {
            //Explicit static constructor to tell C# compiler not to mark type as beforefieldinit
            static LoggerInstance()
            { }

            internal static readonly COLogger m_instance = new COLogger();
        }

        /// <summary>
        /// The nested holder creates the logger on the first access of this property; the public
        /// constructor still allows separate instances that do not share this state.
        /// </summary>
        public static COLogger Instance
        {
            get
            {
                return LoggerInstance.m_instance;
            }
        }

        /// <summary>
        /// The level is set first, so the 'initialized' message is already filtered by the new
        /// level; it is logged at Trace and appears only at Trace or Debug. logFile and logLevel
        /// must not be null, since Equals and ToLower are called on them, and an empty logFile
        /// keeps output on the console only.
        /// </summary>
        public bool Initialize(string logFile, string logLevel)
        {
            if (Instance == null)
                return false;
            m_traceLevel = GetTraceLevel(logLevel);
            m_logStream  = null;
            string sLine;
            if (!logFile.Equals(""))
            {
                LogFile = logFile;
                // A StreamWriter built from a path alone creates the file or overwrites an
                // existing one, so each run starts a fresh log.
                m_logStream = new StreamWriter(m_logFile);
                sLine = "COLogger ('" + m_logFile + "') initialized.";
                Log(sLine, TraceLevelType.Trace);
            }

            else if (m_traceLevel > TraceLevelType.Trace)
            {
                sLine = "COLogger () initialized.";
                Console.WriteLine(sLine, TraceLevelType.Trace);
            }
            return true;
        }

        /// <summary>
        /// Flushes and closes the file, then drops the stream so later lines go only to the
        /// console; a second call sees a null stream and closes nothing.
        /// </summary>
        public void Terminate()
        {
            if (Instance == null)
                return;
            string sLine;
            if (m_logStream != null)
            {
                sLine = "Finalizing COLogger ('" + m_logFile + "').";
                Log(sLine, TraceLevelType.Trace);
                m_logStream.Flush();
                m_logStream.Close();
            }
            else if (m_traceLevel < TraceLevelType.Trace)
            {
                sLine = "Finalizing COLogger ().";
                Console.WriteLine(sLine, TraceLevelType.Trace);
            }
            m_logStream = null;
        }

        public string LogFile
        {
            get { return m_logFile; }
            set { m_logFile = value; }
        }

        public TraceLevelType TraceLevel
        {
            get { return m_traceLevel; }
            set { m_traceLevel = value; }
        }

        public string DebugCategories
        {
            get { return m_debugCategories; }
            set { 
                  // Because the list is lower-cased here and GetTrace and GetDebug match
                  // case-sensitively, callers must pass lower-case category names; a null value
                  // throws in ToLower.
                  m_debugCategories = value.ToLower();
                }
        }

        /// <summary>
        /// Matching ignores case; any unrecognised text, including an empty string, yields Info,
        /// and null throws in ToLower.
        /// </summary>
        public TraceLevelType GetTraceLevel(string traceLevelString)
        {
            string traceLevel = traceLevelString.ToLower();
            if (traceLevel == "debug")
                return TraceLevelType.Debug;
            if (traceLevel == "trace")
                return TraceLevelType.Trace;
            if (traceLevel == "info" || traceLevel == "information")
                return TraceLevelType.Info;
            if (traceLevel == "warn" || traceLevel == "warning")
                return TraceLevelType.Warning;
            if (traceLevel == "crit" || traceLevel == "critical" || traceLevel == "error")
                return TraceLevelType.Critical;
            if (traceLevel == "fatal")
                return TraceLevelType.Fatal;
            return TraceLevelType.Info;
        }

        /// <summary>
        /// True only when the level is exactly Trace and the category text occurs anywhere in the
        /// list; an empty category matches any list, and 'import' also matches a list that contains
        /// 'reimport'.
        /// </summary>
        public bool GetTrace(string category)
        {
            if (TraceLevel == TraceLevelType.Trace && m_debugCategories.Contains(category))
                    return true;
            return false;
        }

        public bool GetDebug(string category)
        {
            if (TraceLevel == TraceLevelType.Debug && m_debugCategories.Contains(category))
                return true;
            return false;
        }

        public void Debug(string logLine)
        {
            Debug(logLine, "");
        }
        public void Trace(string logLine)
        {
            Trace(logLine, "");
        }

        public void Debug(string logLine, string cat)
        {
            // GetDebug needs the level to equal Debug, so this passes only at Debug; the line is
            // then written without a timestamp.
            if (m_traceLevel > TraceLevelType.Debug && !GetDebug(cat))
                return;
            LogNoTime(logLine);
        }

        public void Trace(string logLine, string cat)
        {
            // Passes at Trace or Debug; at Info or above GetTrace is false, so categories never
            // widen output beyond the level.
            if (m_traceLevel > TraceLevelType.Trace && !GetTrace(cat))
                return;
            Log(logLine);
        }

        public void Info(string logLine)
        {
            // Info lines print at the default Info level and at Trace or Debug.
            if (m_traceLevel > TraceLevelType.Info)
                return;
            Log(logLine);
        }

        public void Warning(string logLine)
        {
            if (m_traceLevel > TraceLevelType.Warning)
                return;
            string sLine = "Warning: " + logLine;
            Log(sLine);
            // Counted after logging and only when not filtered: at Critical level a warning is
            // neither printed nor counted.
            ++m_warnings;
        }

        public void CriticalError(string logLine)
        {
            if (m_traceLevel > TraceLevelType.Critical)
                return;
            string sLine = "Critical error: " + logLine;
            Log(sLine);
            ++m_criticalErrors;
            // Keeps the prefixed text, so GetLastError returns for example 'Critical error: ...';
            // a later critical or fatal error overwrites it.
            m_lastError = sLine;
        }

        public void FatalError(string logLine)
        {
            // Fatal is the highest named level, so with any named level configured this line is
            // written and the flag is set.
            if (m_traceLevel > TraceLevelType.Fatal)
                return;
            string sLine = "Fatal error: " + logLine;
            Log(sLine);
            m_fatalErrors = true;
            m_lastError = sLine;
        }

        public void Log(string logLine, TraceLevelType traceLevel)
        {
            if (m_traceLevel > traceLevel)
                return;
            Log(logLine);
        }

        public void Log(string logLine)
        {
            string sTimeStamp;
            // DateTime.ToString uses the current culture's format, so the timestamp layout depends
            // on the machine.
            if (m_bNoTime == false)
                sTimeStamp = System.DateTime.Now.ToString();
            else
                sTimeStamp = "YYYY-MM-DD hh:mm:ss";
            string outLine = "[" + sTimeStamp + "] " + logLine;
            // The console copy is written whether or not a file is open.
            Console.WriteLine(outLine);
            if (Instance != null && m_logStream != null)
            {
                if(m_bRepairNewLines == true)
                {
                    string newString;
                    // Turns bare line feeds in multi-line messages into CRLF pairs in the file
                    // copy only; an existing CRLF becomes CR CR LF, and the console copy is left
                    // unchanged.
                    newString = outLine.Replace("\n", "\r\n");
                    m_logStream.WriteLine(newString);
                }
                else
                    m_logStream.WriteLine(outLine);
            }
                
        }

        public void LogNoTime(string logLine, TraceLevelType traceLevel)
        {
            if (m_traceLevel > traceLevel)
                return;
            LogNoTime(logLine);
        }

        /// <summary>
        /// Uses the same output path as Log but without the bracketed timestamp; Debug writes
        /// through it.
        /// </summary>
        public void LogNoTime(string logLine)
        {
            Console.WriteLine(logLine);
            if (Instance != null && m_logStream != null)
            {
                if (m_bRepairNewLines == true)
                {
                    string newString = logLine.Replace("\n", "\r\n");
                    m_logStream.WriteLine(newString);
                }
                else
                    m_logStream.WriteLine(logLine);
            }

        }

        public void SetNoTime()
        {
            m_bNoTime = true;
        }

        public Boolean SawWarnings()
        {
            return (m_warnings != 0);
        }
        /// <summary>
        /// True when at least one critical error or a fatal error was logged; warnings do not
        /// count.
        /// </summary>
        public Boolean SawErrors()
        {
            return SawCriticalErrors() || SawFatalErrors();
        }
        public Boolean SawCriticalErrors()
        {
            return (m_criticalErrors != 0);
        }
        public Boolean SawFatalErrors()
        {
            return m_fatalErrors;
        }
        private string m_lastError = "";
        public string GetLastError()
        {
            return m_lastError;
        }
    }
}
