/*
 * Drives IPDGenericServices in process against a temporary copy of a sample XML database, checking
 * login and logout, queries, object lookup, expansion, attribute and display definitions from the
 * schema, document streams and writes. The constructor copies the database file to a unique temp
 * path, points the PLM_STUB_DB environment variable at it and sets a current CATSession. Each test
 * then calls Login, which must come after any edit the test makes to the copy. Dispose logs out
 * any token still held and deletes the copy, and the write tests check the file's text afterwards.
 */
using System;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using com.ms.vjsharp.lang;
using com.quavanex.catjsystem;
using com.quavanex.catjsystem.catjsyenv;
using com.quavanex.catjsystem.catjsyreplica;
using com.quavanex.catjwsinfra;
using com.quavanex.catjwsinfra.catjwsitype;
using com.quavanex.pprgenericws;
using com.quavanex.pprgenericws.pprvisualdef;
using com.quavanex.selveto.ipdutilities;
using com.quavanex.selveto.ipdwsimpl;
using com.quavanex.selveto.pprwebbrowser.ipd;
using Xunit;
using ReplicaHolder = com.quavanex.catjwsinfra.catjwsitype.ReplicaHolder;

namespace IPDWSImpl.Tests
{
    /// <summary>The operations of 044's IPDGenericServices, called in process with a current CATSession, on a copy
    /// of the PLM stand-in's sample database (stubs/ERGOPLANDOIMPLLib/data/plmdb.xml). One class, so the tests
    /// sharing the stand-in's in-process database run one after the other.</summary>
    public class IPDGenericServicesTests : IDisposable
    {
        /// <summary>
        /// P1 names the object the tests read back as "Project 1"; CM1 is used as the father of a
        /// created change order.
        /// </summary>
        const string P1 = "00000000-0000-4000-8000-000000000004", CM1 = "00000000-0000-4000-8000-000000000005";

        readonly IPDGenericServices ws = new IPDGenericServices();
        /// <summary>
        /// A fresh file name per test, since xUnit builds a new instance of this class for every
        /// test, so edits and writes of one test never reach another test's copy.
        /// </summary>
        readonly string db = Path.Combine(Path.GetTempPath(), "ipdws-" + Guid.NewGuid().ToString("N") + ".xml");
        /// <summary>
        /// Set by Login and cleared by a test that logs out by itself, so Dispose knows whether a
        /// session is still open.
        /// </summary>
        SessionToken token;

        public IPDGenericServicesTests()
        {
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "plmdb.xml"), db);
            Environment.SetEnvironmentVariable("PLM_STUB_DB", db);
            CATSession.setCurrentSession(new CATSession(CATEnvironment.getEnvironment(null)));
        }

        public void Dispose()
        {
            // Logout failures are swallowed because the session may already have ended during the
            // test, and Dispose must still reach the file deletion.
            if (token != null)
                try { ws.sessionLogout(token); } catch (CATServiceException) { }
            File.Delete(db);
        }

        void Login()
        {
            SessionTokenHolder holder = new SessionTokenHolder();
            // A return code of 0 is the success these tests expect from the service calls; the
            // token comes back through the holder.
            Assert.Equal(0, ws.sessionLogin(new UserNamePassword("admin", "admin"), null, holder).getCode());
            token = (SessionToken)holder.getValue();
            IPDPPRServicesUtil.getIPDConnectorCatEx(token).rollbackTransaction(); // read this test's data file
        }

        /// <summary>
        /// Builds an Identifier from the string's bytes with an empty second part; the tests pass
        /// both GUID strings and the $id$(n) form of the database.
        /// </summary>
        static Identifier Id(string id)
        {
            return new Identifier(StringImpl.getBytes(id), "");
        }

        /// <summary>
        /// Reads the instances of one class out of a raw replica by wrapping it in an IPDReplica;
        /// Name below takes the name value of the instance at the given index.
        /// </summary>
        static IPDInstance[] Instances(Replica replica, string className)
        {
            return new IPDReplica(replica).getIPDInstancesFromClass(className);
        }

        static string Name(Replica replica, string className, int index)
        {
            return (string)Instances(replica, className)[index].getValue("name");
        }

        [Fact]
        public void LoginChecksThePasswordAndLogoutEndsTheSession()
        {
            // A wrong password throws rather than returning a nonzero code, and the exception
            // carries 1308.
            CATServiceException refused = Assert.Throws<CATServiceException>(() => ws.sessionLogin(new UserNamePassword("admin", "wrong"), null, new SessionTokenHolder()));
            Assert.Equal(1308, refused.getErrorCode());
            Login();
            Assert.Equal(0, ws.sessionLogout(token).getCode());
            // The token is kept after logout to show it no longer works: a call with it throws
            // with 1326.
            CATServiceException expired = Assert.Throws<CATServiceException>(() => ws.queryObjects(token, new SelectExpression("SELECT name FROM ergoproject"), 0, -1, new ReplicaHolder()));
            Assert.Equal(1326, expired.getErrorCode());
            // Cleared so Dispose does not log out a session that has already ended.
            token = null;
        }

        [Fact]
        public void LogoutOfOneSessionLeavesTheOtherWorking()
        {
            Login();
            SessionTokenHolder other = new SessionTokenHolder();
            // A second session of the same user; its logout must not end the first, which then
            // still queries, expands and writes.
            ws.sessionLogin(new UserNamePassword("admin", "admin"), null, other);
            Assert.Equal(0, ws.sessionLogout((SessionToken)other.getValue()).getCode());
            ReplicaHolder projects = new ReplicaHolder(), expanded = new ReplicaHolder();
            ws.queryObjects(token, new SelectExpression("SELECT name FROM ergoproject"), 0, -1, projects);
            ws.expandObject(token, Id(P1), "calcmodels", new DirEnum("To"), new SelectExpression("SELECT name FROM crcalcmodel"), 1, expanded);
            // The expanded replica is edited in place and sent back whole; the new name reaching
            // the file shows the update was committed for the surviving session.
            new IPDReplica(expanded.getValue()).setValue(Instances(expanded.getValue(), "crcalcmodel")[0], "name", "Calc model renamed");
            Assert.Equal(0, ws.updateObjects(token, expanded.getValue()).getCode());
            Assert.Contains("Calc model renamed", File.ReadAllText(db));
        }

        [Fact]
        public void QueryFindsProjectsWithAndWithoutWhereClause()
        {
            Login();
            ReplicaHolder all = new ReplicaHolder(), one = new ReplicaHolder();
            // Assert.Equal on the arrays also checks the order, Project 1 before Project 2.
            ws.queryObjects(token, new SelectExpression("SELECT name FROM ergoproject"), 0, -1, all);
            Assert.Equal(new[] { "Project 1", "Project 2" }, Array.ConvertAll(Instances(all.getValue(), "ergoproject"), i => (string)i.getValue("name")));
            ws.queryObjects(token, new SelectExpression("SELECT name, nameshort FROM ergoproject WHERE nameshort = 'P2'"), 0, -1, one);
            Assert.Equal("Project 2", Name(one.getValue(), "ergoproject", 0));
            IntHolder count = new IntHolder();
            // queryObjectsCount hands back the number of matches through an IntHolder instead of a
            // replica; one project has this name.
            ws.queryObjectsCount(token, new SelectExpression("SELECT name FROM ergoproject WHERE name = 'Project 1'"), count);
            Assert.Equal(1, count.getValue());
        }

        [Fact]
        public void GetObjectsByTheirIdsAndRefusesAnUnknownOne()
        {
            Login();
            ReplicaHolder result = new ReplicaHolder();
            // Two ids of different classes in one call, one a GUID and one in the $id$(n) form,
            // with a select clause naming both tables; the result holds an instance in each class.
            ws.getObjects(token, new[] { Id(P1), Id("$id$(5)") }, new SelectClause("SELECT name FROM ergoproject, crcalcmodel"), result);
            Assert.Equal("Project 1", Name(result.getValue(), "ergoproject", 0));
            Assert.Equal("Calc model 1", Name(result.getValue(), "crcalcmodel", 0));
            // An id that matches no object throws with 1318.
            CATServiceException unknown = Assert.Throws<CATServiceException>(() => ws.getObject(token, Id("00000000-0000-4000-8000-000000000099"), new SelectClause(""), new ReplicaHolder()));
            Assert.Equal(1318, unknown.getErrorCode());
        }

        [Fact]
        public void UnknownTableTypeOrIdComesBackAsTheServiceError()
        {
            Login();
            // Assert.Throws demands exactly CATServiceException, so any other exception type
            // coming out of the service would fail these checks.
            Assert.Throws<CATServiceException>(() => ws.queryObjects(token, new SelectExpression("SELECT name FROM nosuchtable"), 0, -1, new ReplicaHolder()));
            ClassIdentifier unknown = new ClassIdentifier("nosuchtype", StringImpl.getBytes("nosuchtype"));
            Assert.Throws<CATServiceException>(() => ws.getAttributesDefinition(token, unknown, new ClassIdentifier[0], new ModeClause("READ"), new ReplicaHolder()));
            // An id in the $id$(n) form with no object gives the same 1318 as an unknown GUID.
            CATServiceException id = Assert.Throws<CATServiceException>(() => ws.getObject(token, Id("$id$(999)"), new SelectClause(""), new ReplicaHolder()));
            Assert.Equal(1318, id.getErrorCode());
        }

        [Fact]
        public void ExpandFollowsChildListsAndCountsTheFoundObjects()
        {
            Login();
            ReplicaHolder result = new ReplicaHolder();
            // Two start objects and two relation names in one string joined by '|', with a select
            // naming both target tables; the result must hold a crcalcmodel and an mfgchangeorder.
            ws.expandObjects(token, new[] { Id(P1), Id(CM1) }, "calcmodels|sb_available", new DirEnum("To"), 1, new SelectExpression("SELECT name FROM crcalcmodel, mfgchangeorder"), result);
            Assert.Equal("Calc model 1", Name(result.getValue(), "crcalcmodel", 0));
            Assert.Equal("Change order 1", Name(result.getValue(), "mfgchangeorder", 0));
            IntHolder count = new IntHolder();
            // With an empty select expression the count still covers the objects found along
            // calcmodels: one for P1.
            ws.expandObjectCount(token, Id(P1), "calcmodels", new DirEnum("To"), new SelectExpression(""), 1, count);
            Assert.Equal(1, count.getValue());
        }

        [Fact]
        public void AttributeAndDisplayDefinitionsComeFromTheSchema()
        {
            Login();
            ClassIdentifier project = new ClassIdentifier("ergoproject", StringImpl.getBytes("ergoproject"));
            ReplicaHolder attributes = new ReplicaHolder();
            ws.getAttributesDefinition(token, project, new ClassIdentifier[0], new ModeClause("READ"), attributes);
            // Attribute definitions come back as AttributeProperties instances whose ids carry the
            // class name in front, while the display definition below lists the bare attribute
            // names.
            Assert.Equal(new[] { "ergoproject.name", "ergoproject.nameshort" }, Array.ConvertAll(Instances(attributes.getValue(), "AttributeProperties"), i => i.getID()));
            PPRDisplayDefinitionHolder display = new PPRDisplayDefinitionHolder();
            ws.getAttributesDisplayDefinition(token, project, new ClassIdentifier[0], new ModeClause("MODIFY"), new ReplicaHolder(), display);
            // With the unedited sample file both attributes land in one group named General on the
            // first page.
            PPRGroupDefinition group = display.getValue().getPages()[0].getGroups()[0];
            Assert.Equal("General", group.getName());
            Assert.Equal(new[] { "name", "nameshort" }, Array.ConvertAll(group.getAttributes(), a => a.getName()));
        }

        [Fact]
        public void DisplayDefinitionPutsEachAttributeIntoItsGroup()
        {
            // Edits the copy's text before Login loads it: nameshort's property 11 changes from 1
            // to 2 and a group named More is added after it. Replace does nothing if the exact
            // text is absent, so a change to the sample file makes the assertion below fail
            // instead of this edit.
            File.WriteAllText(db, File.ReadAllText(db).Replace(
                "<property id=\"11\">1</property><property id=\"16\">1</property><property id=\"17\">ergoproject.nameshort</property></attribute>",
                "<property id=\"11\">2</property><property id=\"16\">1</property><property id=\"17\">ergoproject.nameshort</property></attribute>"
                + "<group name=\"More\"><property id=\"2\">2</property><property id=\"5\">1</property></group>"));
            Login();
            PPRDisplayDefinitionHolder display = new PPRDisplayDefinitionHolder();
            ws.getAttributesDisplayDefinition(token, new ClassIdentifier("ergoproject", StringImpl.getBytes("ergoproject")), new ClassIdentifier[0], new ModeClause("MODIFY"), new ReplicaHolder(), display);
            PPRGroupDefinition[] groups = display.getValue().getPages()[0].getGroups();
            // Groups are compared after sorting their text, so only what each group holds is
            // checked, not the order of the groups.
            Assert.Equal(new[] { "General: name", "More: nameshort" }, Array.ConvertAll(groups, g => g.getName() + ": " + string.Join(",", Array.ConvertAll(g.getAttributes(), a => a.getName()))).OrderBy(x => x));
        }

        // Both projects have a plan type of the master plan type "cell": in P1 its configuration type makes parts
        // below a cell relation objects, in P2 not.
        [Fact]
        public void UpdateWalksTheStructureByTheRelationsOfItsOwnProject()
        {
            // Appends two configuration types, a master plan type with one plan type per project,
            // one cell per project and three parts, all before Login so they are part of the data
            // it loads.
            File.WriteAllText(db, File.ReadAllText(db).Replace("</plmdatabase>",
                "<type name=\"cell_p1\"><parentchild name=\"part\" ppr=\"1\"><pcinfo browser=\"ergoexplorer-projects\" /></parentchild></type><type name=\"cell_p2\" />"
                + "<object id=\"$id$(20)\" table=\"ergoplantype\"><attribute name=\"name\" type=\"string\">cell</attribute></object>"
                + "<object id=\"$id$(21)\" table=\"ergoplantype\"><attribute name=\"name\" type=\"string\">cell</attribute><attribute name=\"master\" type=\"object\">$id$(20)</attribute>"
                + "<attribute name=\"ergoproject\" type=\"object\">$id$(4)</attribute><attribute name=\"configtypename\" type=\"string\">cell_p1</attribute></object>"
                + "<object id=\"$id$(22)\" table=\"ergoplantype\"><attribute name=\"name\" type=\"string\">cell</attribute><attribute name=\"master\" type=\"object\">$id$(20)</attribute>"
                + "<attribute name=\"ergoproject\" type=\"object\">$id$(7)</attribute><attribute name=\"configtypename\" type=\"string\">cell_p2</attribute></object>"
                + "<object id=\"$id$(31)\" table=\"cell\"><attribute name=\"ergoproject\" type=\"object\">$id$(4)</attribute></object>"
                + "<object id=\"$id$(32)\" table=\"cell\"><attribute name=\"ergoproject\" type=\"object\">$id$(7)</attribute></object>"
                + "<object id=\"$id$(41)\" table=\"part\" /><object id=\"$id$(42)\" table=\"part\" /><object id=\"$id$(43)\" table=\"part\" /></plmdatabase>"));
            Login();
            // P1: cell 31 holding part 41; P2: cell 32 holding part 42, which holds part 43, renamed
            foreach (string[] ids in new[] { new[] { "$id$(31)", "$id$(41)" }, new[] { "$id$(32)", "$id$(42)", "$id$(43)" } })
            {
                Replica data = new Replica("UPDATE");
                IPDReplica container = new IPDReplica(data);
                container.createClassDef("startobjects");
                container.createClassDef("part");
                // Both classes get a multi-valued relationship named parts, so one relation name
                // links the start object to a part and a part to the next part.
                container.createAttribute("startobjects", "parts", AttributeType.Relationship).setMultiValuation(true);
                container.createAttribute("part", "parts", AttributeType.Relationship).setMultiValuation(true);
                container.createAttribute("part", "name", AttributeType.String);
                IPDInstance parent = container.createIPDInstance("startobjects", ids[0]);
                for (int i = 1; i < ids.Length; i++)
                {
                    IPDInstance part = container.createIPDInstance("part", ids[i]);
                    container.setValue(parent, "parts", new[] { part });
                    parent = part;
                }
                container.setValue(parent, "name", "Renamed part");
                // Both updates must return 0, and the P2 update must reach part 43 two levels
                // below its cell.
                Assert.Equal(0, ws.updateObjects(token, data).getCode());
            }
            // Only the element of part 43 is checked, found among the root's object elements by
            // its id attribute; Single throws if that id is missing or repeated.
            Assert.Contains("Renamed part", XElement.Load(db).Elements("object").Single(o => (string)o.Attribute("id") == "$id$(43)").ToString());
        }

        [Fact]
        public void DocumentStreamHoldsTheBytesOfTheFile()
        {
            Login();
            string dir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
            Directory.CreateDirectory(dir);
            // Each byte value from 0 to 255 appears once, so any changed or lost value in the
            // stream shows.
            byte[] bytes = new byte[256];
            for (int i = 0; i < bytes.Length; i++) bytes[i] = (byte)i;
            File.WriteAllBytes(Path.Combine(dir, "part.model"), bytes);
            com.quavanex.selveto.ipdif.IPDConnector connector = IPDPPRServicesUtil.getIPDConnectorCatEx(token);
            // The CAD path global and the object's cadfile attribute together name the file the
            // document stream is read from.
            connector.writeGlobalData("graphic_editor", "product_cadpath", dir);
            connector.findBdoById(P1).setAttribute("cadfile", "part.model");
            ReplicaHolder document = new ReplicaHolder();
            ws.getDocumentStream1(token, Id(P1), new MimeInfoHolder(), document);
            // The stream comes back as sbyte[]; the cast to byte maps each value back, for example
            // -1 to 255, before the comparison with the file.
            Assert.Equal(bytes, Array.ConvertAll((sbyte[])Instances(document.getValue(), "Stream")[0].getValue("Datas"), b => (byte)b));
        }

        [Fact]
        public void CreateUpdateAndDeleteAreWrittenToTheDatabaseFile()
        {
            Login();
            Replica data = new Replica("CREATE");
            IPDReplica container = new IPDReplica(data);
            container.createClassDef("mfgchangeorder");
            foreach (string a in new[] { "createobject_fatherid", "createobject_fatherrelation", "createobject_objecttype", "name" })
                container.createAttribute("mfgchangeorder", a, AttributeType.String);
            // Only this instance carries a father id, relation and type, so it is created under
            // CM1; the fatherless instance below has none and must not reach the file.
            IPDInstance order = container.createIPDInstance("mfgchangeorder", "new");
            container.setValue(order, "createobject_fatherid", CM1);
            container.setValue(order, "createobject_fatherrelation", "sb_available");
            container.setValue(order, "createobject_objecttype", "mfgchangeorder");
            container.setValue(order, "name", "Change order 2");
            container.setValue(container.createIPDInstance("mfgchangeorder", "fatherless"), "name", "Change order 3");
            IdentifierArrayHolder created = new IdentifierArrayHolder();
            // created receives the new ids; Assert.Single below requires exactly one, which is
            // then deleted to check that deletion is written as well.
            Assert.Equal(0, ws.createObjects(token, data, created).getCode());
            Assert.Contains("Change order 2", File.ReadAllText(db));
            Assert.DoesNotContain("Change order 3", File.ReadAllText(db));

            ReplicaHolder expanded = new ReplicaHolder();
            ws.expandObject(token, Id(P1), "calcmodels", new DirEnum("To"), new SelectExpression("SELECT name FROM crcalcmodel"), 1, expanded);
            new IPDReplica(expanded.getValue()).setValue(Instances(expanded.getValue(), "crcalcmodel")[0], "name", "Calc model renamed");
            Assert.Equal(0, ws.updateObjects(token, expanded.getValue()).getCode());
            Assert.Contains("Calc model renamed", File.ReadAllText(db));

            Assert.Equal(0, ws.deleteObject(token, Assert.Single(created.getValue())).getCode());
            Assert.DoesNotContain("Change order 2", File.ReadAllText(db));
        }
    }
}
