/*
 * Runs the built COLoader.exe under Mono as a separate process and checks its exit code and
 * console text. Each test writes its input files into a new temporary folder. Export is a change
 * order XML export that ImportTests also uses; the runs here use -analyze and -nolog and read the
 * printed dump of change orders and part instances. The cases cover a plain and a TEA-wrapped
 * file, the usage and version texts, and messages for missing, wrongly named and foreign files and
 * for unknown options. They also cover the file, dir, pattern and calc model options, and a folder
 * holding a truncated file.
 */
using System;
using System.Diagnostics;
using System.IO;
using TEACryptoServices.Tests;
using Xunit;

namespace COLoader.Tests
{
    public class COLoaderTests
    {
        // A V5R18 change-order export: two change orders (the second a child of the first), part instances under
        // the add/cut/extend relations, and the product specification with PRCOTD, PRCEnvTable and status lists.
        internal const string Export =
            "<?xml version=\"1.0\" encoding=\"UTF-8\"?>\n"
            + "<Package Type=\"OSM\" Name=\"Root\" Uuid=\"00000000000000000000000000000001\">\n"
            + " <Package Type=\"CATSpecContainer\" Name=\"ENOVIALCA.DATA\" Uuid=\"0000000000000d40470f865a00000003\">\n"
            + "  <Instance Type=\"ChangeOrder\" Name=\"CO-100\" Uuid=\"c100\" Alias=\"CO-100\">\n"
            + "   <Attribute Name=\"UUID\"><Value Value=\"EXT-CO-100\"/></Attribute>\n"
            + "   <Attribute Name=\"V_name\"><Value Value=\"Bracket change\"/></Attribute>\n"
            + "   <Attribute Name=\"V_description\"><Value Value=\"Move the bracket\"/></Attribute>\n"
            + "   <Attribute Name=\"ChangeOrder\"><Target Uuid=\"c101\"/></Attribute>\n"
            + "   <Attribute Name=\"AddII\">\n"
            + "    <Instance Type=\"PartInstance\" Name=\"3A0001\" Uuid=\"p1\">\n"
            + "     <Attribute Name=\"UUID\"><Value Value=\"3A0001\"/></Attribute>\n"
            + "     <Attribute Name=\"LinkUUID\"><Value Value=\"AB12\"/></Attribute>\n"
            + "    </Instance>\n"
            + "   </Attribute>\n"
            + "   <Attribute Name=\"CutII\">\n"
            + "    <Instance Type=\"PartInstance\" Name=\"3A0002\" Uuid=\"p2\">\n"
            + "     <Attribute Name=\"UUID\"><Value Value=\"3A0002\"/></Attribute>\n"
            + "    </Instance>\n"
            + "   </Attribute>\n"
            + "  </Instance>\n"
            + "  <Instance Type=\"ChangeOrder\" Name=\"CO-101\" Uuid=\"c101\" Alias=\"CO-101\">\n"
            + "   <Attribute Name=\"UUID\"><Value Value=\"EXT-CO-101\"/></Attribute>\n"
            + "   <Attribute Name=\"V_name\"><Value Value=\"Bolt change\"/></Attribute>\n"
            + "   <Attribute Name=\"ExtII\">\n"
            + "    <Instance Type=\"PartInstance\" Name=\"3A0003\" Uuid=\"p3\">\n"
            + "     <Attribute Name=\"UUID\"><Value Value=\"3A0003\"/></Attribute>\n"
            + "    </Instance>\n"
            + "   </Attribute>\n"
            + "  </Instance>\n"
            + "  <Instance Type=\"VPMProductSpecification\" Name=\"PRC1\" Uuid=\"s1\">\n"
            + "   <Attribute Name=\"PRCOTD\"><Value Value=\"OTD1\"/></Attribute>\n"
            + "   <Attribute Name=\"PRCEnvTable\"><Value Value=\"ENV\"/></Attribute>\n"
            + "   <Attribute Name=\"In Work\"><Target Uuid=\"c100\"/></Attribute>\n"
            + "   <Attribute Name=\"Available\"><Target Uuid=\"c101\"/></Attribute>\n"
            + "  </Instance>\n"
            + " </Package>\n"
            + "</Package>\n";

        internal static string NewDir()
        {
            // A GUID in N format has no dashes, so each test gets its own folder name and sees no
            // other test's files.
            string dir = Path.Combine(Path.GetTempPath(), "coloader-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            return dir;
        }

        /// <summary>Runs a program of the build under Mono in dir; returns its exit code and console output.</summary>
        internal static int Run(string exe, string args, string dir, out string output)
        {
            // Only the program path is quoted, so a base directory with spaces stays one argument.
            // args is appended as it stands, so callers pass options already separated by spaces.
            // Redirection needs UseShellExecute false.
            var start = new ProcessStartInfo("mono", "\"" + Path.Combine(AppDomain.CurrentDomain.BaseDirectory, exe) + "\" " + args)
            { UseShellExecute = false, RedirectStandardOutput = true, RedirectStandardError = true, WorkingDirectory = dir };
            using (var p = Process.Start(start))
            {
                // Standard error is read asynchronously while standard output is read to its end.
                // Reading one stream after the other could block if the program fills the error
                // pipe while the test waits on output. The result is all of stdout followed by all
                // of stderr, not interleaved.
                var err = p.StandardError.ReadToEndAsync();
                output = p.StandardOutput.ReadToEnd() + err.Result;
                // Both streams are drained before the wait, so ExitCode is set once it returns.
                p.WaitForExit();
                return p.ExitCode;
            }
        }

        [Fact]
        public void AnalyzeDumpsPlainAndTeaWrappedFile()
        {
            string dir = NewDir();
            File.WriteAllText(Path.Combine(dir, "plain.xml"), Export);
            // The same export is also stored TEA-wrapped, with a description string.
            File.WriteAllBytes(Path.Combine(dir, "binary.xml"), TeaFile.Wrap(Export, "Plant 7 export"));

            // Both files must give the same dump, so the wrapped file is read as the same export.
            foreach (string file in new[] { "plain.xml", "binary.xml" })
            {
                string text;
                int rc = Run("COLoader.exe", "-co " + file + " -analyze -nolog", dir, out text);
                Assert.True(rc == 0, text);
                // The calc model name comes from the specification: instance name PRC1,
                // PRCEnvTable ENV and PRCOTD OTD1 give PRC1_ENV.OTD1.
                Assert.Contains("PRC1_ENV.OTD1", text);
                Assert.Contains("---- ChangeOrders (2) ----", text);
                Assert.Contains("c100 Bracket change", text);
                // The status comes from the specification attribute that targets the change order:
                // In Work targets c100 and gives status=in work, and Available targets c101.
                Assert.Contains("    status=in work", text);
                // CO-100's ChangeOrder attribute targets c101, which is listed as [CO]; AddII,
                // CutII and ExtII list as add, cut and extend.
                Assert.Contains("    -> [CO] c101", text);
                Assert.Contains("    -> [add] 3A0001", text);
                Assert.Contains("    -> [cut] 3A0002", text);
                Assert.Contains("c101 Bolt change", text);
                Assert.Contains("    status=available", text);
                Assert.Contains("    -> [extend] 3A0003", text);
                // Three part instances in all: two under CO-100 and one under CO-101.
                Assert.Contains("---- PartInstances (3) ----", text);
            }
            string tea;
            // A separate run captures the import line, which marks the file as binary and shows in
            // brackets the description given to TeaFile.Wrap.
            Run("COLoader.exe", "-co binary.xml -analyze -nolog", dir, out tea);
            Assert.Contains("Importing change order XML file (binary) 'binary.xml' (Plant 7 export)...", tea);
        }

        [Fact]
        public void UsageAndVersionTexts()
        {
            string dir = NewDir(), text;
            Assert.Equal(0, Run("COLoader.exe", "-usage -nolog", dir, out text));
            Assert.Contains("    -deleteinvalid                  only delete all invalid change orders", text);
            // Usage must list -deleteinvalid, and the longer name deleteallinvalid must not appear
            // anywhere.
            Assert.DoesNotContain("deleteallinvalid", text);
            Assert.Equal(0, Run("COLoader.exe", "-version -nolog", dir, out text));
            // Only the labels are checked, because the values depend on the build.
            Assert.Contains("    version         ", text);
            Assert.Contains("    build info      release ", text);
        }

        [Fact]
        public void MissingFileWrongTypeAndUnknownOptionEndInMessages()
        {
            string dir = NewDir(), text;
            // notes.txt has valid content, but its .txt name makes the program skip it with a
            // warning and still exit 0.
            File.WriteAllText(Path.Combine(dir, "notes.txt"), Export);
            // Only the Uuid of the inner container package differs, and that alone makes the
            // program reject the file as not a change order file.
            File.WriteAllText(Path.Combine(dir, "other.xml"), Export.Replace("0000000000000d40470f865a00000003", "00e89a2036e51479c34fd22cf9773a8b"));

            // A missing file is fatal and gives exit code 1.
            Assert.Equal(1, Run("COLoader.exe", "-co missing.xml -analyze -nolog", dir, out text));
            Assert.Contains("Fatal error: File or directory 'missing.xml' not found", text);
            Assert.Equal(0, Run("COLoader.exe", "-co notes.txt -analyze -nolog", dir, out text));
            Assert.Contains("Warning: File 'notes.txt' skipped", text);
            Assert.Equal(0, Run("COLoader.exe", "-co other.xml -analyze -nolog", dir, out text));
            Assert.Contains("Warning: File 'other.xml' is not a valid change order XML file", text);
            // An unknown option is fatal even when the file itself is valid.
            Assert.Equal(1, Run("COLoader.exe", "-co other.xml -bogus -nolog", dir, out text));
            Assert.Contains("Fatal error: Unknown command line option(s) -bogus", text);
        }

        [Fact]
        public void FileDirPatternAndCalcModelOptionsTakeTheirValues()
        {
            string dir = NewDir(), text;
            Directory.CreateDirectory(Path.Combine(dir, "in"));
            File.WriteAllText(Path.Combine(dir, "in", "co1.xml"), Export);

            // -file takes a path relative to the working folder, like -co.
            Assert.Equal(0, Run("COLoader.exe", "-file in/co1.xml -analyze -nolog", dir, out text));
            Assert.Contains("---- ChangeOrders (2) ----", text);
            // -dir counts one XML file in the folder. -cm takes the next argument as its value, so
            // PRC1_ENV.OTD1 must not be reported as an unknown option.
            Assert.Equal(0, Run("COLoader.exe", "-dir in -cm PRC1_ENV.OTD1 -analyze -nolog", dir, out text));
            Assert.Contains("Directory 'in' (1 XML files)", text);
            Assert.DoesNotContain("Unknown command line option", text);
            // An absolute path with a wildcard matches co1.xml, the single file in the folder.
            Assert.Equal(0, Run("COLoader.exe", "-co " + Path.Combine(dir, "in", "co*.xml") + " -analyze -nolog", dir, out text));
            Assert.Contains("(1 matches)", text);
        }

        [Fact]
        public void AnalyzeDirReportsTruncatedFileAndDumpsEachFileOnItsOwn()
        {
            string dir = NewDir(), text;
            File.WriteAllText(Path.Combine(dir, "a.xml"), Export);
            // Replacing "c10 changes only the Uuid attributes and targets c100 and c101 to d100
            // and d101, since the values EXT-CO-100 and EXT-CO-101 have no quote before the c.
            // Part names 3A000n become 3B000n.
            File.WriteAllText(Path.Combine(dir, "b.xml"), Export.Replace("\"c10", "\"d10").Replace("3A000", "3B000"));
            // The first 900 characters stop mid-document, so parsing this file fails.
            File.WriteAllText(Path.Combine(dir, "cut.xml"), Export.Substring(0, 900));

            // The truncated file makes the run exit 1, yet the other two files are still dumped.
            Assert.Equal(1, Run("COLoader.exe", "-dir . -analyze -nolog", dir, out text));
            Assert.Contains("Critical error: File './cut.xml' caused XML exception '", text);
            Assert.Contains("d100 Bracket change", text);
            Assert.Contains("c100 Bracket change", text);
            // Splitting on the header and subtracting one counts its occurrences. Two headers mean
            // a.xml and b.xml are each dumped alone, not merged into one dump of four change
            // orders.
            Assert.Equal(2, text.Split(new[] { "---- ChangeOrders (2) ----" }, StringSplitOptions.None).Length - 1);
            Assert.Equal(2, text.Split(new[] { "---- PartInstances (3) ----" }, StringSplitOptions.None).Length - 1);
        }
    }
}
