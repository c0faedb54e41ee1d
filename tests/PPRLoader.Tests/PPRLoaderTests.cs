/*
 * Runs the PPRLoader executable under mono as a child process and checks what it prints to
 * standard output. Each case writes a small XML export with Package elements, passes it with -lca
 * or +lca and a project name, and reads all of stdout before waiting for the process to exit. Run
 * can replace HOME, so the child reads its registry settings from a tree under a temp directory.
 */
using System;
using System.IO;
using System.Diagnostics;
using Xunit;

namespace PPRLoader.Tests
{
    public class PPRLoaderTests
    {
        [Fact]
        public void V5ExportIsHandedToTheLcaLoader()
        {
            string file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".xml");
            // The Package with the .DATA name carries the Uuid that the output must report as the
            // version UUID.
            File.WriteAllText(file, "<?xml version=\"1.0\"?>\n<Root>\n <Package Type=\"CATSpecContainer\" Name=\"ENOVIALCA.DATA\" Uuid=\"0000000000000d5443e86d8a000003c7\"/>\n</Root>\n");

            var start = new ProcessStartInfo("mono", "\"" + Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PPRLoader.exe") + "\" -lca " + file + " -project P1")
            { UseShellExecute = false, RedirectStandardOutput = true };
            string text;
            using (var loader = Process.Start(start))
            {
                // Reading to the end before WaitForExit keeps the child from blocking when its
                // output fills the pipe buffer.
                text = loader.StandardOutput.ReadToEnd();
                loader.WaitForExit();
            }

            Assert.Contains("version UUID is '0000000000000d5443e86d8a000003c7'", text);
            Assert.Contains("ENOVIA V5 XML export file is in ascii format", text);
            Assert.Contains("Invoking ENOVIA VPM V5 import (lcaloader -lca " + file + " -project P1)", text);
        }

        [Fact]
        public void VersionComesFromTheDataPackageNotAnEarlierContainer()
        {
            string file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".xml");
            // An earlier container with a different Uuid comes first, and the test expects the
            // Uuid of the DATA package, not this one.
            File.WriteAllText(file, "<?xml version=\"1.0\"?>\n<Root>\n <Package Type=\"CATSpecContainer\" Name=\"ENOVIALCA.SETTINGS\" Uuid=\"11111111111111111111111111111111\"/>\n"
                + " <Package Type=\"CATSpecContainer\" Name=\"ENOVIALCA.DATA\" Uuid=\"0000000000000d5443e86d8a000003c7\"/>\n</Root>\n");

            string text = Run("-lca " + file + " -project P1", null);

            Assert.Contains("version UUID is '0000000000000d5443e86d8a000003c7'", text);
            Assert.Contains("Invoking ENOVIA VPM V5 import (lcaloader -lca " + file + " -project P1)", text);
        }

        [Fact]
        public void ForcedLcaImportPassesTheLcaOption()
        {
            string file = V5Export();
            // With +lca instead of -lca, the invoked command line still shows -lca.
            Assert.Contains("Invoking ENOVIA VPM V5 import (lcaloader -lca " + file + " -project P1)", Run("+lca " + file + " -project P1", null));
        }

        [Fact]
        public void WriteToConsoleStoredAsDwordTurnsConsoleOutputOff()
        {
            string home = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"));
            // Mono stores CurrentUser registry keys as directories under HOME, each with a
            // values.xml file, and this creates the loader's key path.
            string key = Path.Combine(home, ".mono/registry/CurrentUser/software/selveto/torlatec/pprloader/pcs");
            Directory.CreateDirectory(key);
            // writetoconsole is stored with type int and value 0, and the assertions below expect
            // no Invoking line and a finish with errors.
            File.WriteAllText(Path.Combine(key, "values.xml"), "<values>\n<value name=\"writetoconsole\"\ntype=\"int\">0</value>\n</values>\n");

            string text = Run("-lca " + V5Export() + " -project P1", home);

            Assert.DoesNotContain("Invoking", text);
            Assert.Contains("...Done with errors", text);
        }

        static string V5Export()
        {
            string file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".xml");
            File.WriteAllText(file, "<?xml version=\"1.0\"?>\n<Root>\n <Package Type=\"CATSpecContainer\" Name=\"ENOVIALCA.DATA\" Uuid=\"0000000000000d5443e86d8a000003c7\"/>\n</Root>\n");
            return file;
        }

        static string Run(string arguments, string home)
        {
            var start = new ProcessStartInfo("mono", "\"" + Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PPRLoader.exe") + "\" " + arguments)
            { UseShellExecute = false, RedirectStandardOutput = true };
            // When home is null, the child inherits this process's HOME.
            if (home != null)
                start.EnvironmentVariables["HOME"] = home;
            using (var loader = Process.Start(start))
            {
                string text = loader.StandardOutput.ReadToEnd();
                loader.WaitForExit();
                return text;
            }
        }
    }
}
