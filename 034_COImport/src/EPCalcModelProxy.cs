/*
 * Wraps a calc model object from the COM data layer, identified by its nameshort attribute, which
 * is held in the inherited ENOVIAId. A proxy is built either from a bare external id or from a
 * live object, optionally loading its name and a second attribute. dump writes the fields through
 * the shared COLogger.
 */
using System;
using ERGOPLANDOIMPLLib;

namespace COImport
{
    public class EPCalcModelProxy : EPIPDObject
    {
        public const string ClassName = "crcalcmodel";
        public const string IdAttribute = "nameshort";

        private string m_name = "";
        private string m_number = "";
        private string m_description = "";
        private string m_prc = "";

        public EPCalcModelProxy(string externalId)
        {
            ENOVIAId = externalId;
        }

        /// <summary>
        /// A failure to read the id is logged with Log rather than CriticalError and construction
        /// continues with the id empty. Without expand only the GetId value is kept and no object
        /// is attached, so later loadObject and storeObject calls return false.
        /// </summary>
        public EPCalcModelProxy(IEP_BaseDataObject ipdObj,bool expand)
        {
            if (ipdObj != null)
            {
                try
                {
                    ENOVIAId = (string)ipdObj.GetAttribute(IdAttribute);
                }
                catch (Exception e)
                {
                    string sMessage = "Exception '" + e.Message + "' occured in C'tor EPCalcModelProxy(\"" + ipdObj + "\").";
                    COLogger.Instance.Log(sMessage);

                }
                if (expand)
                {
                    setObject(ipdObj);
                    Array attrNames = Array.CreateInstance(typeof(System.String), 2);
                    Array attrValues = Array.CreateInstance(typeof(System.Object), 2, 2);

                    attrNames.SetValue("name", 0);
                    attrNames.SetValue(IdAttribute, 1);
                    // GetAttributes replaces attrValues; the values are read from column 1 of rows
                    // 0 and 1, so Description receives the value read for IdAttribute, and a null
                    // value would throw in ToString.
                    loadObject(attrNames, ref attrValues);
                    Name = attrValues.GetValue(0, 1).ToString();
                    Description = attrValues.GetValue(1, 1).ToString();
                }
                else
                {
                    Id = ipdObj.GetId();
                }
            }
        }

        public string Name
        {
            get { return m_name; }
            set { m_name = value; }
        }

        public string Number
        {
            get { return m_number; }
            set { m_number = value; }
        }
        public string Description
        {
            get { return m_description; }
            set { m_description = value; }
        }
        public string PRC
        {
            get { return m_prc; }
            set { m_prc = value; }
        }
        public string ExternalId
        {
            get { return ENOVIAId; }
            set { ENOVIAId = value; }
        }
        public void dump(bool header)
        {
            string sLine;
            if (header)
            {
                sLine = "---- ProductSpecification/Calc Model ----";
                COLogger.Instance.Log(sLine);
            }
            sLine = Name + " " + ENOVIAId;
            COLogger.Instance.Log(sLine);
            // The line labelled prc prints Description, not the PRC property.
            sLine = "    prc=" + Description;
            COLogger.Instance.Log(sLine);
        }

        private delegate void LogDelegate(string logLine);
    }
}
