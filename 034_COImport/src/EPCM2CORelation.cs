/*
 * Holds one link between a calc model proxy and a change order together with a status text; the
 * constructor sets the status, and Type stays null until it is assigned.
 */
using System;

namespace COImport
{
    public class EPCM2CORelation : EPIPDObject
    {
        private string m_type;
        private string m_status;
        private EPCalcModelProxy m_calcModel;
        private EPChangeOrder m_changeOrder;

        public EPCM2CORelation(EPCalcModelProxy cm, EPChangeOrder co, string status)
        {
            m_calcModel = cm;
            m_changeOrder = co;
            Status = status;
        }

        public string Type
        {
            get { return m_type; }
            set { m_type = value; }
        }

        public string Status
        {
            get { return m_status; }
            set { m_status = value; }
        }
    }
}
