/*
 * Runs the MapAttributes program on a small package export written both as a reference file and as
 * a matching instance file, and checks which attributes appear in each part of its console
 * listing. One test loads the assembly and calls its entry point with Console.Out redirected; the
 * other starts it as a separate process in the files' folder and compares the listing of a compact
 * export with that of the indented one.
 */
using System;
using System.IO;
using System.Reflection;
using Xunit;

namespace MapAttributes.Tests
{
    public class MapAttributesTests
    {
        // Exports are indented, one element a line.
        const string Model = "<Package Name=\"ROOT\">\n <Package Name=\"Car.Body\">\n  <Instance Name=\"_Clink_1\">\n   <Attribute Name=\"PART_LIST.Hidden\"/>\n  </Instance>\n"
            + "  <Instance Name=\"I1\">\n   <Attribute Name=\"PART_LIST.Mass\"/>\n   <Attribute Name=\"OTHER.Colour\"/>\n   <Attribute Name=\"DOCUMENT.Title\"/>\n  </Instance>\n </Package>\n</Package>\n";

        [Fact]
        public void MainListsReferenceAndInstanceAttributes()
        {
            string dir = Path.Combine(Path.GetTempPath(), "mapattr-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            File.WriteAllText(Path.Combine(dir, "model.v4"), Model);
            File.WriteAllText(Path.Combine(dir, "Instance_model.v4"), Model);

            var output = new StringWriter();
            TextWriter old = Console.Out;
            // Output is captured to read the listing, and the old writer is restored in finally so
            // a throwing run does not leave later tests writing into this StringWriter.
            Console.SetOut(output);
            int rc;
            try
            {
                rc = (int)Assembly.Load("MapAttributes").EntryPoint.Invoke(null, new object[] { new[] { Path.Combine(dir, "model.v4") } });
            }
            finally { Console.SetOut(old); }

            string text = output.ToString();
            Assert.True(rc == 0, text);
            // The heading splits the text: before it the reference file's attributes, prefixed
            // with Car from the package name; after it the instance file's attributes.
            int instancePart = text.IndexOf("Attributes in instance file:");
            Assert.True(instancePart > 0 && text.Substring(0, instancePart).Contains("Car.DOCUMENT.Title"), text);
            Assert.Contains("Car.PART_LIST.Mass", text.Substring(0, instancePart));
            Assert.DoesNotContain("Colour", text.Substring(0, instancePart));
            Assert.DoesNotContain("Hidden", text);
            Assert.Contains("OTHER.Colour", text.Substring(instancePart));
            Assert.Contains("PART_LIST.Mass", text.Substring(instancePart));
            Assert.DoesNotContain("Could not open instance file", text);
        }

        /// <summary>The listing of a run of the program on model as reference and instance file.</summary>
        static string List(string model)
        {
            string dir = Path.Combine(Path.GetTempPath(), "mapattr-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            File.WriteAllText(Path.Combine(dir, "model.v4"), model);
            File.WriteAllText(Path.Combine(dir, "Instance-model.v4"), model);
            // The working directory is the temp folder, so the relative argument model.v4 names
            // the file written there; the whole standard output is returned.
            var start = new System.Diagnostics.ProcessStartInfo("mono", "\"" + Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MapAttributes.exe") + "\" model.v4")
            { UseShellExecute = false, RedirectStandardOutput = true, WorkingDirectory = dir };
            using (var p = System.Diagnostics.Process.Start(start))
                return p.StandardOutput.ReadToEnd();
        }

        [Fact]
        public void ExportWithoutWhitespaceListsAllAttributes()
        {
            // Drops newlines and pairs of spaces, then the single spaces left between tags: "
            // <Package" after a removed newline becomes "> <", and a three-space indent leaves one
            // space the same way.
            string listing = List(Model.Replace("\n", "").Replace("  ", "").Replace("> <", "><"));
            Assert.Equal(List(Model), listing);
            Assert.Contains("Car.DOCUMENT.Title", listing);
            Assert.Contains("OTHER.Colour", listing);
        }
    }
}
