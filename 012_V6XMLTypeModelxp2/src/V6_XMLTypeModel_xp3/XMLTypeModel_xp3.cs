/*
 * Data classes model a second project layout in which lines contain stations, stations contain
 * workplaces, and a process section lists processes with a time. Links between items are kept
 * apart in a relation section as pairs of ID strings: one type orders a predecessor process before
 * a successor, and another ties a process to a plant ID. Nothing here checks that these IDs exist.
 * Every list is created empty in its owner's constructor, but Project's sections stay null until
 * assigned. ProjectChange holds only the process-to-plant pairs, without the rest of a project.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace V6_XMLTypeModel_xp3
{
    public class Workplace
    {
        public String ID;
        public String Name;

        public Workplace() { }
    }


    public class Station
    {
        public String ID;
        public String Name;

        public List<Workplace> CollectionOfWorkplaces;

        public Station() 
        {
            CollectionOfWorkplaces = new List<Workplace>();
        }
    }


    public class Line
    {
        public String ID;
        public String Name;

        public List<Station> CollectionOfStations;

        public Line() 
        {
            CollectionOfStations = new List<Station>();
        }
    }


    public class ResourceSection
    {
        public List<Line> CollectionOfLines;

        public ResourceSection() 
        {
            CollectionOfLines = new List<Line>();
        }
    }



    public class Process
    {
        public String ID;
        public String Name;
        public String Time;

        public Process() { }
    }


    public class ProcessSection
    {
        public List<Process> CollectionOfProcesses;

        public ProcessSection() 
        {
            CollectionOfProcesses = new List<Process>();
        }
    }


    public class Process_mustprecede_process
    {
        public String IDPred;
        public String IDSucc;

        public Process_mustprecede_process() { }
    }

    public class Proc_runningon_plant
    {
        public String IDProcess;
        public String IDPlant;

        public Proc_runningon_plant() { }
    }
    

    public class RelationSection
    {
        public List<Process_mustprecede_process> CollectionOf_process_mustprecede_process;
        public List<Proc_runningon_plant> CollectionOf_proc_runningon_plant;

        public RelationSection() 
        {
            CollectionOf_process_mustprecede_process = new List<Process_mustprecede_process>();
            CollectionOf_proc_runningon_plant = new List<Proc_runningon_plant>();
        }
    }




    public class Project
    {
        /// <summary>
        /// With XmlSerializer these attributes give the section elements capitalized names such as
        /// ResourceSection, instead of the lower-case field names the serializer would use by
        /// default.
        /// </summary>
        [XmlElement (ElementName = "ResourceSection")]
        public ResourceSection resourceSection;
        [XmlElement(ElementName = "ProcessSection")]
        public ProcessSection processSection;
        [XmlElement (ElementName = "RelationSection")]
        public RelationSection relationSection;
    }


    public class RelationSectionChange
    {
        public List<Proc_runningon_plant> CollectionOf_proc_runningon_plant;

        public RelationSectionChange() 
        {
            CollectionOf_proc_runningon_plant = new List<Proc_runningon_plant>();
        }
    }


    public class ProjectChange
    {
        /// <summary>
        /// Keeps the element name RelationSectionChange in XML, matching the capitalized naming of
        /// Project's sections.
        /// </summary>
        [XmlElement(ElementName = "RelationSectionChange")]
        public RelationSectionChange relationSectionChange;
    }
}
