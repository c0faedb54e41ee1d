/*
 * Data-only classes describe a project as a tree: a resource section holding lines, and a process
 * section holding processes and process plans. Each plan names the processes it uses by pairs of
 * external ID and version rather than holding the process objects themselves. Collection holders
 * create their lists empty in their constructors, while the section fields of ProcessSection,
 * ResourceSection and Project start null until assigned.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace V6_XMLTypeModel_xp2
{
    public class Process
    {
        public String description;
        public String time;
        public String externalID;
        public String version;
    }


    public class Processes
    {
        public List<Process> collectionOfProcesses;

        public Processes()
        {
            collectionOfProcesses = new List<Process>();
        }
    }


    public class ProcessUUID
    {
        public String externalID;
        public String version;

        /// <summary>
        /// Compares both fields with string ==, which is case-sensitive value equality, so
        /// ("A","1") matches ("A","1") but not ("a","1"). Two null IDs also match, and a null other
        /// throws.
        /// </summary>
        public bool isEquivalentTo(ProcessUUID other)
        {
            if (this.externalID == other.externalID && this.version == other.version)
                return true;
            else
                return false;
        }
    }


    public class ProcessPlan
    {
        public String externalID;
        public String version;

        public List<ProcessUUID> collectionOfProcessUUIDs;

        public ProcessPlan()
        {
            collectionOfProcessUUIDs = new List<ProcessUUID>();
        }
    }


    public class ProcessPlans
    {
        public List<ProcessPlan> collectionOfProcessPlans;

        public ProcessPlans()
        {
            collectionOfProcessPlans = new List<ProcessPlan>();
        }
    }


    public class ProcessSection
    {
        public ProcessPlans processPlans;
        public Processes processes;

        public ProcessSection()
        {
        }
    }


    public class Line
    {
        public String externalID;
        public String version;
    }


    public class Lines
    {
        public List<Line> collectionOfLines;

        public Lines()
        {
            collectionOfLines = new List<Line>();
        }
    }


    public class ResourceSection
    {
        public Lines lines;
    }


    public class Project
    {
        public ResourceSection resourceSection;
        public ProcessSection processSection;
    }
}
