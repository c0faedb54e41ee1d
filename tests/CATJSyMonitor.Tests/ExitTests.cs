/*
 * Compiles a tiny program that only fetches a monitor, runs it under mono, and checks from its
 * joined output that the monitor's socket manager started listening and that nothing printed an
 * exception.
 */
using System;
using System.Diagnostics;
using System.IO;
using Xunit;

namespace CATJSyMonitor.Tests
{
    public class ExitTests
    {
        static string Run(string file, string args)
        {
            var start = new ProcessStartInfo(file, args) { UseShellExecute = false, RedirectStandardOutput = true, RedirectStandardError = true };
            using (var p = Process.Start(start))
            {
                // Standard error is read in the background while standard output is read to its
                // end, so a full error pipe cannot stall the child; the output text comes first in
                // the result.
                var err = p.StandardError.ReadToEndAsync();
                string text = p.StandardOutput.ReadToEnd() + err.Result;
                p.WaitForExit();
                return text;
            }
        }

        [Fact]
        public void ProgramUsingTheMonitorEndsQuietly()
        {
            // a small program that gets a monitor, which opens the trace console's SocketListener thread, and ends
            string bin = AppDomain.CurrentDomain.BaseDirectory, exe = Path.Combine(bin, "monitorcaller.exe");
            File.WriteAllText(exe + ".cs", "class P { static void Main() { com.quavanex.catjsystem.catjsymonitor.CATMonitorManager.get(\"Tests.Exit\"); } }");
            Run("mcs", "-out:\"" + exe + "\" -r:\"" + Path.Combine(bin, "CATJSyMonitor.dll") + "\" -r:\"" + Path.Combine(bin, "vjslib.dll") + "\" \"" + exe + ".cs\"");
            string text = Run("mono", "\"" + exe + "\"");
            Assert.Contains("CATMonitorSocketManager listening on port", text);
            Assert.DoesNotContain("Exception", text);
        }
    }
}
