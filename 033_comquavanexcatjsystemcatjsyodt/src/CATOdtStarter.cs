/*
 * Starts an ODT run from the command line. Main has to run before main, because main's lookups of
 * ODTEnvFile and ODTMode read the system properties that Main fills. main reads the key=value
 * lines of the ODTEnvFile file into a Properties table. It then passes that table and the
 * arguments to the remote starter when ODTMode is remote, and to the local starter otherwise. A
 * missing ODTEnvFile property, a missing file or a read error ends the process with an exit code.
 */
using com.ms.vjsharp.cor;
using com.ms.vjsharp.lang;
using System;
using System.Runtime.CompilerServices;

namespace com.quavanex.catjsystem.catjsyodt
{
    /// <summary>
    /// mainly class of starters of Odt. 
    /// </summary>
    public sealed class CATOdtStarter
    {

        // the program's entry point: -Dname=value arguments become system properties, as the
        // J# launcher gave them; the others go to main
        public static void Main(String[] args)
        {
            java.util.Properties props = com.quavanex.v5jsystem.v5jsybase.PlatformUtils.getSystemProperties(args);
            for (java.util.Enumeration e = props.keys(); e.hasMoreElements(); )
            {
                String key = (String)e.nextElement();
                // Putting each pair into the global system properties is what lets the later
                // getProperty calls in main see them.
                java.lang.System.getProperties().put(key, props.getProperty(key));
            }
            com.quavanex.v5jsystem.v5jsybase.Environment.initFromCommandLine(args);
            main(System.Array.FindAll(args, a => !a.StartsWith("-D")));
        }

        /// <summary>
        /// Main system function of CATOdtStarter. It reads the 'odt=' parameter in
        /// the java command line to decide which starter to use: LocalOdt
        /// or RemoteOdt starters.
        /// </summary>
        /// <param name="args">arguments passed to the process</param>
        public static void main(String[] args)
        {
            // Runs ObjectImpl's static initializer now, before any Java-style property or stream
            // call below.
            RuntimeHelpers.RunClassConstructor(typeof(ObjectImpl).TypeHandle);
            String odtEnv = java.lang.System.getProperty("ODTEnvFile");
            if (odtEnv == null)
            {
                java.lang.System.@out.println("Error: env. var. 'ODTEnvFile' missing. Use java parameter ODTEnvFile=[Environment file path]");
                // Exits with RC_MISSING_ARG; the environment file is never opened in this case.
                java.lang.System.exit(CATIOdt_Fields.RC_MISSING_ARG);
            }

            java.util.Properties odtEnvProps = new java.util.Properties();

            try // read 'ODTEnvFile' file to get ODT environment
            {
                java.io.File odtEnvFile = new java.io.File(odtEnv);
                java.io.BufferedReader buff = new java.io.BufferedReader(new java.io.InputStreamReader(new java.io.FileInputStream(odtEnvFile)));
                String line;
                while ((line = buff.readLine()) != null)
                {
                    // The line is split at its first '=', so "ADL_ODT_IN=/x=y" gives key
                    // "ADL_ODT_IN" and value "/x=y". A line with no '=' is skipped. "=v" gives an
                    // empty key. Neither part is trimmed.
                    int ind = line.IndexOf('=');
                    if (ind >= 0)
                    {
                        String key = line.Substring(0, ind);
                        String value = line.Substring(ind + 1);
                        odtEnvProps.put(key, value);
                    }
                }
            }
            catch (java.io.FileNotFoundException e)
            {
                java.lang.System.@out.println("Error: could not find 'ODTEnvFile' file: '" + odtEnv + "'");
                java.lang.System.exit(CATIOdt_Fields.RC_INTERNAL_ERROR);
            }
            catch (java.io.IOException e)
            {
                java.lang.System.@out.println("Error: while reading 'ODTEnvFile' file: '" + odtEnv + "'");
                java.lang.System.exit(CATIOdt_Fields.RC_INTERNAL_ERROR);
            }




            String odtMode = java.lang.System.getProperty("ODTMode");
            // The comparison ignores case, so "Remote" also selects the remote starter; any other
            // value, or none, selects the local one.
            if (odtMode != null && StringImpl.equalsIgnoreCase(odtMode, "remote"))
                CATRemoteOdtStarter.main(args, odtEnvProps);
            else
                CATLocalOdtStarter.main(args, odtEnvProps);
            // Runs only after the chosen starter's main has returned.
            com.ms.vjsharp.util.Utilities.cleanupAfterMainReturns();
        }

        [JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
        [JavaFlags(4227077)]
        public System.Object MemberwiseClone()
        {
            ObjectImpl.clone(this);
            return base.MemberwiseClone();
        }

        [JavaFlags(4227073)]
        public override System.String ToString()
        {
            return ObjectImpl.jloToString(this);
        }

    }
}
