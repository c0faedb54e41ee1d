/*
 * Builds replicas through the class and instance model and checks that they survive XML, binary
 * and schema-checked round trips, that date conversion gives the same results on two threads, that
 * commit drops removed instances and that migration handles a superclass listed after its
 * subclass. Parts supplies a shared two-instance replica, and most tests convert it or their own
 * replica to the pprreplica form with ReplicaMigration before writing it out.
 */
using com.quavanex.catjsystem.catjsyreplica;
using Xunit;
using OldReplica = com.quavanex.pprgenericws.pprreplica.Replica;

namespace PPRGenericWS.Tests
{
    /// <summary>A replica filled through its model, as the services fill their results, written out and read back.</summary>
    public class ReplicaTests
    {
        /// <summary>Two parts, the second pointing at the first; the first with a cleared description.</summary>
        static Replica Parts()
        {
            // Values are set by attribute index in the order the attributes were added: 0 name, 1
            // count, 2 parent, 3 description. The first part's name has angle brackets to exercise
            // escaping; its description is cleared, while the second part's count is never set.
            Replica replica = new Replica("QUERY_OBJECTS");
            ClassDef part = replica.createClassDef("ergocompbase");
            part.getAttributes().add(new AttributeDef("name", AttributeType.String));
            part.getAttributes().add(new AttributeDef("count", AttributeType.Integer));
            part.getAttributes().add(new AttributeDef("parent", AttributeType.Relationship));
            part.getAttributes().add(new AttributeDef("description", AttributeType.String));
            Instance first = part.createInstance(), second = part.createInstance();
            first.setValue(0, "Part <1>");
            first.setValue(1, new java.lang.Integer(3));
            first.clearValue(3);
            second.setValue(0, "Part 2");
            second.setValue(2, first);
            return replica;
        }

        [Fact]
        public void XmlRoundTripKeepsClassesAndInstances()
        {
            java.io.StringWriter xml = new java.io.StringWriter();
            // Marshalled into a string and parsed back with a ReplicaParser through the XML parser
            // helper.
            Parts().marshall(xml, true, false);
            ReplicaParser parser = new ReplicaParser();
            com.quavanex.catjsystem.catjsyxmlparser.XmlParserStuff.extract(parser, new java.io.StringReader(xml.ToString()), false, true);

            Replica read = parser.getReplica();
            Assert.Equal("QUERY_OBJECTS", read.getName());
            ClassDef part = read.getClasses().getItem(0);
            Assert.Equal("ergocompbase", part.getName());
            Assert.Equal(AttributeType.Relationship, part.getAttributes().getItem(2).getAttributeType());
            Instance first = part.getInstances().getItem(0), second = part.getInstances().getItem(1);
            Assert.Equal("Part <1>", first.getValue(0));
            Assert.Equal(3, ((java.lang.Integer)first.getValue(1)).intValue());
            // A cleared value and a value never set stay distinct after parsing, and the relation
            // resolves to the very instance parsed as the first part.
            Assert.True(first.isCleared(3));
            Assert.False(second.isDefined(1));
            Assert.Same(first, second.getValue(2));
        }

        [Fact]
        public void BinaryRoundTripKeepsInstances()
        {
            OldReplica old = com.quavanex.pprgenericws.pprreplica.ReplicaMigration.fromNewToOld(Parts());

            // The migrated replica goes to binary and back; the count must still be a
            // java.lang.Integer and the parent the same object as the first part read.
            OldReplica read = OldReplica.getReplicaFromBinary(OldReplica.getBinaryFromReplica(old, false), false);
            Assert.Equal("QUERY_OBJECTS", read.getName());
            com.quavanex.pprgenericws.pprreplica.InstanceSet parts = read.getModels().getItem("ergocompbase").getInstances();
            Assert.Equal(2, parts.getCount());
            Assert.Equal("Part <1>", parts.getItem(0).getValue("name"));
            Assert.IsType<java.lang.Integer>(parts.getItem(0).getValue("count"));
            Assert.Same(parts.getItem(0), parts.getItem(1).getValue("parent"));
        }

        [Fact]
        public void ReplicaWithADateWritesItsSchemaAndReadsBack()
        {
            Replica replica = new Replica("PLAN");
            ClassDef step = replica.createClassDef("step");
            step.getAttributes().add(new AttributeDef("due", AttributeType.Date));
            java.util.Date due = new java.util.Date(1678786013000L);
            step.createInstance().setValue(0, due);
            OldReplica old = com.quavanex.pprgenericws.pprreplica.ReplicaMigration.fromNewToOld(replica);
            string dir = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "replica-" + System.Guid.NewGuid().ToString("N"));
            System.IO.Directory.CreateDirectory(dir);
            // The schema is written as the replica's name plus .xsd into the folder that
            // setSchemaLocation names below, so the parse can find it.
            System.IO.File.WriteAllText(System.IO.Path.Combine(dir, "PLAN.xsd"), old.getXsd());
            Assert.Contains("<due>", old.getXml(true));

            // The schema location is static, so it is reset in finally to keep other tests from
            // parsing against this folder.
            OldReplica.setSchemaLocation(dir);
            OldReplica read = new OldReplica();
            try { com.quavanex.catjsystem.catjsyxmlparser.XmlParserStuff.extract(read, new java.io.StringReader(old.getXml(false)), false, true); }
            finally { OldReplica.setSchemaLocation(null); }
            // Compared by getTime, so only the instant matters, not the Date object.
            Assert.Equal(due.getTime(), ((java.util.Date)read.getModels().getItem("step").getInstances().getItem(0).getValue("due")).getTime());
        }

        [Fact]
        public void DatesParsedAndWrittenOnTwoThreadsComeOutRight()
        {
            com.quavanex.pprgenericws.pprreplica.AttributeType date = com.quavanex.pprgenericws.pprreplica.AttributeType.Date;
            // Expected values are computed once up front; the task then parses the same text while
            // this thread formats the same date, both through the one shared Date attribute type,
            // and any result differing from the first counts as wrong.
            long parsed = ((java.util.Date)date.getObjectFromString("2004-03-07T09:05:01.042")).getTime();
            java.util.Date due = new java.util.Date(1678786013000L);
            string written = date.getStringFromObject(due);
            System.Threading.Tasks.Task<int> parser = System.Threading.Tasks.Task.Run(() =>
            {
                int wrong = 0;
                for (int i = 0; i < 200000; i++)
                    if (((java.util.Date)date.getObjectFromString("2004-03-07T09:05:01.042")).getTime() != parsed)
                        wrong++;
                return wrong;
            });
            int wrongWritten = 0;
            for (int i = 0; i < 200000; i++)
                if (date.getStringFromObject(due) != written)
                    wrongWritten++;
            // Result waits for the task, so both loops have finished before the counts are
            // checked.
            Assert.Equal(0, parser.Result);
            Assert.Equal(0, wrongWritten);
        }

        [Fact]
        public void IndentedReplicaWithAComposedInstanceReadsBack()
        {
            Replica replica = new Replica("KIT");
            ClassDef part = replica.createClassDef("part");
            part.getAttributes().add(new AttributeDef("name", AttributeType.String));
            ClassDef kit = replica.createClassDef("kit");
            AttributeDef holds = new AttributeDef("holds", AttributeType.Relationship);
            // With composition mode on, the held wheel must read back from the indented XML as an
            // instance carrying its name.
            holds.setCompositionMode(true);
            kit.getAttributes().add(holds);
            Instance wheel = part.createInstance();
            wheel.setValue(0, "wheel");
            kit.createInstance().setValue(0, wheel);
            OldReplica old = com.quavanex.pprgenericws.pprreplica.ReplicaMigration.fromNewToOld(replica);
            string dir = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "replica-" + System.Guid.NewGuid().ToString("N"));
            System.IO.Directory.CreateDirectory(dir);
            System.IO.File.WriteAllText(System.IO.Path.Combine(dir, "KIT.xsd"), old.getXsd());

            OldReplica.setSchemaLocation(dir);
            OldReplica read = new OldReplica();
            try { com.quavanex.catjsystem.catjsyxmlparser.XmlParserStuff.extract(read, new java.io.StringReader(old.getXml(false)), false, true); }
            finally { OldReplica.setSchemaLocation(null); }
            com.quavanex.pprgenericws.pprreplica.Instance held = (com.quavanex.pprgenericws.pprreplica.Instance)read.getModels().getItem("kit").getInstances().getItem(0).getValue("holds");
            Assert.Equal("wheel", held.getValue("name"));
        }

        [Fact]
        public void CommitRemovesAdjacentDeletedInstances()
        {
            OldReplica old = com.quavanex.pprgenericws.pprreplica.ReplicaMigration.fromNewToOld(Parts());
            com.quavanex.pprgenericws.pprreplica.Model parts = old.getModels().getItem("ergocompbase");
            // A third instance joins the two from Parts, then indexes 0 and 1 are removed; after
            // commit exactly one instance is left and it is not marked deleted.
            parts.createInstance();
            parts.getInstances().remove(0);
            parts.getInstances().remove(1);
            old.commit();
            Assert.Equal(1, parts.getInstances().getCount());
            Assert.False(parts.getInstances().getItem(0).isDeleted());
        }

        [Fact]
        public void SubclassListedBeforeItsSuperclassIsMigratedOnce()
        {
            OldReplica old = new OldReplica("CHAIN");
            com.quavanex.pprgenericws.pprreplica.Model[] chain = new com.quavanex.pprgenericws.pprreplica.Model[3];
            string[] names = { "base", "middle", "leaf" };
            for (int i = 0; i < 3; i++)
            {
                com.quavanex.pprgenericws.pprreplica.ClassDef classDef = new com.quavanex.pprgenericws.pprreplica.ClassDef(names[i]);
                if (i > 0)
                    classDef.setSuperName(names[i - 1]);
                chain[i] = new com.quavanex.pprgenericws.pprreplica.Model(classDef);
            }
            // Appended leaf first, so each subclass comes before its superclass in the list; the
            // migrated replica must hold three classes, none added twice.
            for (int i = 2; i >= 0; i--)
                old.getModels().append(chain[i]);
            foreach (com.quavanex.pprgenericws.pprreplica.Model model in chain)
                model.verify();

            Replica migrated = com.quavanex.pprgenericws.pprreplica.ReplicaMigration.fromOldToNew(old);
            Assert.Equal(3, migrated.getClasses().getCount());
        }
    }
}
