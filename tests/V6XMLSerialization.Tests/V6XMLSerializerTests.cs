/*
 * Round-trips a small Project through V6_XMLSerializer. Sample builds one line holding a station
 * with a workplace, plus two processes and two relations, and AssertSample checks one value from
 * each section after reading. The first test writes and reads plainly, then overwrites the file
 * with another root type. The second test derives an XSD from Project, reads with validation, and
 * checks that validation problems are reported on the console.
 */
using System;
using System.IO;
using System.Xml.Schema;
using System.Xml.Serialization;
using V6_XMLSerialization;
using V6_XMLTypeModel_xp3;
using Xunit;

namespace V6XMLSerialization.Tests
{
    public class V6XMLSerializerTests
    {
        static Project Sample()
        {
            var station = new Station { ID = "S1", Name = "Station 1" };
            station.CollectionOfWorkplaces.Add(new Workplace { ID = "W1", Name = "Left" });
            var line = new Line { ID = "L1", Name = "Line" };
            line.CollectionOfStations.Add(station);
            // All three sections are created explicitly, while their collections are used without
            // any set-up.
            var project = new Project { resourceSection = new ResourceSection(), processSection = new ProcessSection(), relationSection = new RelationSection() };
            project.resourceSection.CollectionOfLines.Add(line);
            // Time is a string, so "12.5" is compared as text, not as a number.
            project.processSection.CollectionOfProcesses.Add(new Process { ID = "P1", Name = "Mount", Time = "12.5" });
            project.processSection.CollectionOfProcesses.Add(new Process { ID = "P2", Name = "Screw", Time = "3" });
            // The relation refers to the two processes by their IDs.
            project.relationSection.CollectionOf_process_mustprecede_process.Add(new Process_mustprecede_process { IDPred = "P1", IDSucc = "P2" });
            // IDPlant refers to the workplace W1, not to the line or the station.
            project.relationSection.CollectionOf_proc_runningon_plant.Add(new Proc_runningon_plant { IDProcess = "P1", IDPlant = "W1" });
            return project;
        }

        static void AssertSample(Project read)
        {
            Assert.Equal("W1", read.resourceSection.CollectionOfLines[0].CollectionOfStations[0].CollectionOfWorkplaces[0].ID);
            Assert.Equal("12.5", read.processSection.CollectionOfProcesses[0].Time);
            Assert.Equal("P2", read.relationSection.CollectionOf_process_mustprecede_process[0].IDSucc);
            Assert.Equal("W1", read.relationSection.CollectionOf_proc_runningon_plant[0].IDPlant);
        }

        [Fact]
        public void ProjectIsWrittenAndReadBack()
        {
            string file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".xml");
            var serializer = new V6_XMLSerializer();
            serializer.WriteType(Sample(), file);

            AssertSample(serializer.ReadType<Project>(file));
            // A file of another root type gives no project rather than an exception.
            serializer.WriteType(new ProjectChange(), file);
            Assert.Null(serializer.ReadType<Project>(file));
        }

        [Fact]
        public void ProjectIsReadWithValidationAgainstItsSchema()
        {
            string dir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            var schemas = new XmlSchemas();
            // The schema is built by reflection over the Project type, through the standard
            // XmlSerializer import and export mappings.
            new XmlSchemaExporter(schemas).ExportTypeMapping(new XmlReflectionImporter().ImportTypeMapping(typeof(Project)));
            string xsd = Path.Combine(dir, "project.xsd");
            // Only the first exported schema is written to the file.
            using (var w = File.CreateText(xsd)) schemas[0].Write(w);

            var serializer = new V6_XMLSerializer();
            string file = Path.Combine(dir, "project.xml");
            serializer.WriteType(Sample(), file);

            var console = new StringWriter();
            TextWriter old = Console.Out;
            // Console output is captured because validation reports go there instead of being
            // thrown, and finally restores the original writer.
            Console.SetOut(console);
            try
            {
                AssertSample(serializer.ReadTypeWithValidation<Project>(file, xsd));
                // A valid file must leave the console empty.
                Assert.Equal("", console.ToString());
                // Inserting an unknown element before IDPred makes the file invalid against the
                // schema.
                File.WriteAllText(file, File.ReadAllText(file).Replace("<IDPred>", "<Unknown/><IDPred>"));
                serializer.ValidateType(file, xsd);
                // ValidateType reports problems as console lines containing "XML-Validation:".
                Assert.Contains("XML-Validation:", console.ToString());
            }
            finally { Console.SetOut(old); }
        }
    }
}
