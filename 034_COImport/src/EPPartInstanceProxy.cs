/*
 * Wraps a part instance object from the COM data layer, identified by its vpm_instanceid2
 * attribute, which is held in the inherited ENOVIAId and exposed as InstanceId. Like the calc
 * model proxy, it is built from a bare id or from a live object and attaches that object only when
 * expand is true. dump writes the instance id and name through COLogger.
 */
using System;
using ERGOPLANDOIMPLLib;

namespace COImport
{
    public class EPPartInstanceProxy : EPIPDObject
    {
        public const string ClassName            = "ergocompbase";
        public const string IdAttribute          = "vpm_instanceid2";
        public const string AdditionalIdAttribute= "vpm_instanceid1";
        public const string ProjectAttribute     = "ergoproject";

        private int    m_orderNumber;
        private string m_partName = "";
        private string m_partNumber = "";
        private string m_linkUuid = "";

        public EPPartInstanceProxy(string instanceId)
        {
            ENOVIAId = instanceId;
        }

        /// <summary>
        /// A failure to read the id is logged with Log rather than CriticalError, so it does not
        /// count as an error, and the id stays empty. With expand the object is attached and Id and
        /// ObjectId are filled; otherwise only Id is kept.
        /// </summary>
        public EPPartInstanceProxy(IEP_BaseDataObject ipdObj, bool expand)
        {
            if (ipdObj != null)
            {
                try
                {
                    ENOVIAId = (string)ipdObj.GetAttribute(IdAttribute);
                }
                catch (Exception e)
                {
                    string sMessage = "Exception '" + e.Message + "' occured in C'tor EPPartInstanceProxy(\"" + ipdObj + "\").";
                    COLogger.Instance.Log(sMessage);
                   
                }
                if (expand)
                {
                    setObject(ipdObj);
                }
                else
                {
                    Id = ipdObj.GetId();
                }
            }
        }

        public string Name
        {
            get { return m_partName; }
            set { m_partName = value; }
        }

        public string Number
        {
            get { return m_partNumber; }
            set { m_partNumber = value; }
        }

        public string InstanceId
        {
            get { return ENOVIAId; }
            set { ENOVIAId = value; }
        }

        public int getOrderNumber()
        {
            return m_orderNumber;
        }

        public void dump(bool header)
        {
            string sLine;
            if (header)
            {
                sLine = "---- PartInstance (" + ENOVIAId + ") ----";
                COLogger.Instance.Log(sLine);
            }
            sLine =  InstanceId + " " + Name;
            COLogger.Instance.Log(sLine);
        }
    }
}
