/*
 * Describes a reference to a change order by external id, uuid and object id, plus an update state
 * parsed through EPChangeOrder; attaching the order copies its ids in.
 */
namespace COImport
{
    public class EPChangeOrderLink
    {
        private string            m_id = "";
        private string            m_uuid = "";
        private string            m_poetId = "";
        private EPChangeOrder     m_changeOrder = null;
        private EPChangeOrder.UpdateStateType     m_updateState = EPChangeOrder.UpdateStateType.Unknown;

        public EPChangeOrderLink()
        {
        }
        public EPChangeOrderLink(string uuid)
        {
            Uuid = uuid;
        }
        public EPChangeOrderLink(EPChangeOrder co)
        {
            setChangeOrder(co);
        }
        public string Id
        {
            get { return m_id; }
            set { m_id = value; }
        }
        public string Uuid
        {
            get { return m_uuid; }
            set { m_uuid = value; }
        }
        public string ObjectId
        {
            get { return m_poetId; }
            set { m_poetId = value; }
        }
        public EPChangeOrder.UpdateStateType UpdateState
        {
            get { return m_updateState; }
            set { m_updateState = value; }
        }

        /// <summary>
        /// Stores and returns the state that EPChangeOrder.getUpdateState derives from the text.
        /// </summary>
        public EPChangeOrder.UpdateStateType setUpdateState(string updateStateString)
        {
            return m_updateState = EPChangeOrder.getUpdateState(updateStateString);
        }
        public EPChangeOrder.UpdateStateType getUpdateState()
        {
            return m_updateState;
        }
        public EPChangeOrder getChangeOrder()
        {
            return m_changeOrder;
        }

        /// <summary>
        /// Copies ExternalId into Id and Uuid from the order; passing null detaches the order but
        /// leaves the ids copied earlier, and ObjectId is never touched here.
        /// </summary>
        public void setChangeOrder(EPChangeOrder co)
        {
            m_changeOrder = co;
            if (m_changeOrder != null)
            {
                Id   = m_changeOrder.ExternalId;
                Uuid = m_changeOrder.Uuid;
            }
        }
    }
}
