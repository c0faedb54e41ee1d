/*
 * Runs COLoader.exe, and PPRLoader.exe, which starts it for change order files, against a PLM
 * database whose data file is named by PLM_STUB_DB. It then checks through the database client API
 * what the import created or changed. Each test calls Seed to write a new data file and build
 * project P1 with its calc model and three part instances. Login then writes the credentials the
 * program reads into the current user's registry. Run rolls back afterwards so the root reads what
 * the program committed. xUnit disposes each test's instance, and Dispose clears those registry
 * values.
 */
using System;
using System.Collections.Generic;
using System.IO;
using EPIPDCLIENTLib;
using ERGOPLANDOIMPLLib;
using Microsoft.Win32;
using Xunit;

namespace COLoader.Tests
{
    /// <summary>Jobs against the PLM database stand-in (its data file named by PLM_STUB_DB), seeded through its API.
    /// One class, so the tests sharing the stand-in's in-process database run one after the other.</summary>
    public class ImportTests : IDisposable
    {
        /// <summary>
        /// The current-user registry key the program takes its login from; Login writes it and
        /// Dispose clears it.
        /// </summary>
        const string KeyPath = @"Software\SELVETO\ergoplan\PPRLoader";

        /// <summary>
        /// These are set by Seed and read by the checks; xUnit builds a new instance for each test,
        /// so each test has its own.
        /// </summary>
        IEP_BaseDataObject root, project, calcModel;

        /// <summary>A data file with the users and the two roots; then project P1, its calc model PRC1_ENV.OTD1
        /// and the part instances 3A0001..3A0003 made through the client.</summary>
        string Seed()
        {
            string dir = COLoaderTests.NewDir(), db = Path.Combine(dir, "plm.xml");
            File.WriteAllText(db, "<plmdatabase nextid=\"10\">"
                + "<object id=\"$id$(1)\" table=\"singleuser\"><attribute name=\"name\">admin</attribute><attribute name=\"password\">admin</attribute></object>"
                + "<object id=\"$id$(2)\" table=\"singleuser\"><attribute name=\"name\">planner</attribute><attribute name=\"password\">pw7</attribute></object>"
                + "<object id=\"$id$(3)\" table=\"projectroot\"/><object id=\"$id$(4)\" table=\"archivroot\"/></plmdatabase>");
            // Setting the variable in this process points both the client here and the program at
            // this file, since a started process inherits the environment.
            Environment.SetEnvironmentVariable("PLM_STUB_DB", db);
            IEPIPDClient client = new EPIPDClientClass();
            client.SetLoginInfo("admin", "admin");
            int id = client.GetNewClientId();
            root = (IEP_BaseDataObject)client.GetServerCOMObjectSlowByProgId(id, "ERGOPLANDOIMPL.DOProjectRoot");
            root.RollbackTransaction(); // read this test's data file
            project = root.NewChild("ergoproject", "ergoproject");
            project.SetAttribute("nameshort", "P1");
            calcModel = project.NewChild("calcmodels", "crcalcmodel");
            calcModel.SetAttribute("name", "Calc model");
            calcModel.SetAttribute("nameshort", "PRC1_ENV.OTD1");
            calcModel.SetAttribute("externalid", project.GetId());
            foreach (string pi in new[] { "3A0001", "3A0002", "3A0003" })
            {
                IEP_BaseDataObject part = project.NewChild("ergocompbase", "ergocompbase");
                part.SetAttribute("vpm_instanceid2", pi);
                // The export gives 3A0001 the LinkUUID AB12; the other two have none and get prd.
                // followed by their own name.
                part.SetAttribute("vpm_instanceid1", pi == "3A0001" ? "prd.ab12" : "prd." + pi);
                part.SetAttribute("ergoproject", project);
            }
            // Committing before the program runs lets it find P1, its calc model and the part
            // instances.
            client.CommitAllTransactions();
            client.Disconnect();
            return dir;
        }

        static void Login(string user, string password)
        {
            // CreateSubKey opens the key when it exists and creates it otherwise.
            using (RegistryKey key = Registry.CurrentUser.CreateSubKey(KeyPath))
            {
                key.SetValue("username", user);
                key.SetValue("password", password);
                key.Flush(); // Mono writes its registry file lazily; the program reads it in another process
            }
        }

        public void Dispose()
        {
            // OpenSubKey returns null when no key was written, and DeleteValue with false does not
            // throw for a missing value.
            using (RegistryKey key = Registry.CurrentUser.OpenSubKey(KeyPath, true))
                if (key != null)
                {
                    key.DeleteValue("username", false);
                    key.DeleteValue("password", false);
                    key.Flush();
                }
        }

        int Run(string args, string dir, out string text)
        {
            // Every run gets -nolog appended.
            int rc = COLoaderTests.Run("COLoader.exe", args + " -nolog", dir, out text);
            root.RollbackTransaction(); // read what the program committed
            return rc;
        }

        /// <summary>Values of an attribute of the objects in a list, e.g. the part instances a change order adds.</summary>
        static List<string> Names(IEP_BaseDataObject obj, string list, string attribute)
        {
            var names = new List<string>();
            IEPEnumBaseDataObject e = obj.GetChildren(list);
            // GetSingleNext returns null once the list is exhausted.
            for (IEP_BaseDataObject o = e.GetSingleNext(); o != null; o = e.GetSingleNext())
                names.Add((string)o.GetAttribute(attribute));
            // Sorting makes the comparison with the expected arrays independent of list order.
            names.Sort();
            return names;
        }

        /// <summary>
        /// A linear scan of the project's change orders by externalid; it returns null when none
        /// matches, such as after a delete.
        /// </summary>
        IEP_BaseDataObject ChangeOrder(string externalId)
        {
            IEPEnumBaseDataObject e = project.GetChildren("mfgchangeorder");
            for (IEP_BaseDataObject o = e.GetSingleNext(); o != null; o = e.GetSingleNext())
                if ((string)o.GetAttribute("externalid") == externalId)
                    return o;
            return null;
        }

        [Fact]
        public void ImportCreatesThenUpdatesChangeOrders()
        {
            string dir = Seed(), text;
            File.WriteAllText(Path.Combine(dir, "co.xml"), COLoaderTests.Export);
            Login("planner", "pw7");
            Assert.True(Run("-co co.xml -project P1", dir, out text) == 0, text);

            // The first import creates both change orders, with externalid taken from each one's
            // UUID attribute.
            Assert.Equal(new[] { "EXT-CO-100", "EXT-CO-101" }, Names(project, "mfgchangeorder", "externalid"));
            IEP_BaseDataObject co100 = ChangeOrder("EXT-CO-100");
            // V_description is stored as note.
            Assert.Equal("Move the bracket", co100.GetAttribute("note"));
            // The calc model's status lists hold change orders: In Work targets CO-100, named
            // Bracket change, so it lands in sb_inwork.
            Assert.Equal(new[] { "Bracket change" }, Names(calcModel, "sb_inwork", "name"));
            Assert.Equal(new[] { "Bolt change" }, Names(calcModel, "sb_available", "name"));
            Assert.Equal(new[] { "3A0001" }, Names(co100, "sb_add", "vpm_instanceid2"));
            Assert.Equal(new[] { "3A0002" }, Names(co100, "sb_cut", "vpm_instanceid2"));
            // CO-101 is the child named by CO-100's ChangeOrder attribute.
            Assert.Equal(new[] { "EXT-CO-101" }, Names(co100, "mfgchangeorder", "externalid"));
            Assert.Equal(new[] { "3A0003" }, Names(ChangeOrder("EXT-CO-101"), "sb_extend", "vpm_instanceid2"));

            // The changed export: CO-100 is incorporated, extends 3A0003 instead of cutting 3A0002; CO-101 is gone.
            string changed = COLoaderTests.Export
                .Replace("   <Attribute Name=\"ChangeOrder\"><Target Uuid=\"c101\"/></Attribute>\n", "")
                .Replace("CutII\">\n    <Instance Type=\"PartInstance\" Name=\"3A0002\" Uuid=\"p2\">\n     <Attribute Name=\"UUID\"><Value Value=\"3A0002\"/>",
                         "ExtII\">\n    <Instance Type=\"PartInstance\" Name=\"3A0003\" Uuid=\"p3\">\n     <Attribute Name=\"UUID\"><Value Value=\"3A0003\"/>")
                .Replace("<Attribute Name=\"In Work\">", "<Attribute Name=\"Incorporated\">")
                .Replace("   <Attribute Name=\"Available\"><Target Uuid=\"c101\"/></Attribute>\n", "");
            // This removes the CO-101 block, from its opening line up to the start of the
            // specification instance; the length is the difference of the two indexes.
            changed = changed.Remove(changed.IndexOf("  <Instance Type=\"ChangeOrder\" Name=\"CO-101\""),
                changed.IndexOf("  <Instance Type=\"VPMProductSpecification\"") - changed.IndexOf("  <Instance Type=\"ChangeOrder\" Name=\"CO-101\""));
            File.WriteAllText(Path.Combine(dir, "co.xml"), changed);
            Assert.True(Run("-co co.xml -project P1", dir, out text) == 0, text);

            // The same id shows the second import updated CO-100 in place instead of recreating
            // it. With ?., a missing order fails as a null mismatch rather than an exception.
            Assert.Equal(co100.GetId(), ChangeOrder("EXT-CO-100")?.GetId());
            // CO-101 is no longer in the export, so it is gone from the project.
            Assert.Equal(new[] { "EXT-CO-100" }, Names(project, "mfgchangeorder", "externalid"));
            // The status moves from in work to incorporated.
            Assert.Empty(Names(calcModel, "sb_inwork", "name"));
            Assert.Equal(new[] { "Bracket change" }, Names(calcModel, "sb_incorporated", "name"));
            Assert.Equal(new[] { "3A0001" }, Names(co100, "sb_add", "vpm_instanceid2"));
            // The cut list is emptied and the extend list gains 3A0003.
            Assert.Empty(Names(co100, "sb_cut", "vpm_instanceid2"));
            Assert.Equal(new[] { "3A0003" }, Names(co100, "sb_extend", "vpm_instanceid2"));
        }

        [Fact]
        public void InvalidateAllThenDeleteInvalidRemovesTheChangeOrders()
        {
            string dir = Seed(), text;
            File.WriteAllText(Path.Combine(dir, "co.xml"), COLoaderTests.Export);
            Login("planner", "pw7");
            Assert.True(Run("-co co.xml -project P1", dir, out text) == 0, text);

            // -invalidateall with a project and calc model empties the status list but keeps both
            // change orders.
            Assert.True(Run("-project P1 -cm PRC1_ENV.OTD1 -invalidateall", dir, out text) == 0, text);
            Assert.True(text.Contains("Invalidating all change orders of calc model 'PRC1_ENV.OTD1'."), text);
            Assert.Empty(Names(calcModel, "sb_inwork", "name"));
            Assert.Equal(2, Names(project, "mfgchangeorder", "externalid").Count);

            // -deleteinvalid then removes the invalidated change orders.
            Assert.True(Run("-project P1 -cm PRC1_ENV.OTD1 -deleteinvalid", dir, out text) == 0, text);
            Assert.Empty(Names(project, "mfgchangeorder", "externalid"));

            // Without -project the project name is empty, which is fatal with exit 1.
            Assert.Equal(1, Run("-invalidateall", dir, out text));
            Assert.Contains("Fatal error: Project '' not found.", text);
        }

        [Fact]
        public void LoginTakesRegistryCredentialsOrTestModeAdmin()
        {
            string dir = Seed(), text;
            File.WriteAllText(Path.Combine(dir, "co.xml"), COLoaderTests.Export);
            // With a wrong password the run exits 1 with a warning and imports nothing.
            Login("planner", "wrong");
            Assert.True(Run("-co co.xml -project P1", dir, out text) == 1, text);
            Assert.Contains("Warning: Could not connect to Manufacturing Hub database or login aborted.", text);
            Assert.Empty(Names(project, "mfgchangeorder", "externalid"));
            // PPRLoader with the same credentials reports exit code 1 as well.
            Assert.Equal(1, COLoaderTests.Run("PPRLoader.exe", "-co co.xml -project P1", dir, out text));
            Assert.Contains("Import done with errors (exitcode=1).", text);

            // With -test the import succeeds even though the registry still holds the wrong
            // password, and both change orders are created.
            Assert.True(Run("-file co.xml -project P1 -test", dir, out text) == 0, text);
            Assert.Equal(2, Names(project, "mfgchangeorder", "externalid").Count);
        }

        [Fact]
        public void DirImportReportsTruncatedFileAndImportsTheOthers()
        {
            string dir = Seed(), text;
            File.WriteAllText(Path.Combine(dir, "co.xml"), COLoaderTests.Export);
            File.WriteAllText(Path.Combine(dir, "cut.xml"), COLoaderTests.Export.Substring(0, 900));
            Login("planner", "pw7");
            // The truncated file gives exit 1 and a critical error, yet co.xml's change orders are
            // still imported.
            Assert.True(Run("+dir . -project P1", dir, out text) == 1, text);
            Assert.Contains("Critical error: File './cut.xml' caused XML exception '", text);
            Assert.Equal(new[] { "EXT-CO-100", "EXT-CO-101" }, Names(project, "mfgchangeorder", "externalid"));
        }

        [Fact]
        public void PPRLoaderStartsCOLoaderForChangeOrderFile()
        {
            string dir = Seed(), text;
            // The export is stored TEA-wrapped; PPRLoader reports it as binary and starts COLoader
            // with the same arguments.
            File.WriteAllBytes(Path.Combine(dir, "co.xml"), TEACryptoServices.Tests.TeaFile.Wrap(COLoaderTests.Export, "CO export"));
            Login("planner", "pw7");
            int rc = COLoaderTests.Run("PPRLoader.exe", "-co co.xml -project P1", dir, out text);
            // This run does not go through Run, so the rollback is done here to see what was
            // committed.
            root.RollbackTransaction();

            Assert.True(rc == 0, text);
            Assert.Contains("CO XML export file is in binary format.", text);
            Assert.Contains("COLoader -co co.xml -project P1...", text);
            Assert.Contains("Import done without errors.", text);
            Assert.Equal(new[] { "EXT-CO-100", "EXT-CO-101" }, Names(project, "mfgchangeorder", "externalid"));
        }
    }
}
