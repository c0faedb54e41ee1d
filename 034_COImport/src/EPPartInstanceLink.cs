/*
 * Describes one part instance referenced by an add, cut or extend operation, with an update state
 * and ids copied from an attached EPPartInstanceProxy. Static helpers convert operations between
 * enum values, lower-case text and relation names, so a parsed operation can be mapped to its
 * relation.
 */
using System;

namespace COImport
{
    public class EPPartInstanceLink
    {
        public enum OperationType
        {
            Unknown = -1,
            Add = 0,
            Cut = 1,
            Extend = 2
        };

        public enum UpdateStateType
        {
            Unknown = -1,
            Invalid = 0,
            New = 1,
            Existing = 2,
            Delete = 3
        };

        private int m_orderNumber;

        private string m_id = "";
        private string m_uuid = "";
        private string m_linkUuid = "";
        private string m_poetId = "";
        private EPPartInstanceProxy m_partInstance = null;
        /// <summary>
        /// Stays Unknown until a constructor or setOperation assigns an operation.
        /// </summary>
        private OperationType m_operation = OperationType.Unknown;
        private UpdateStateType m_updateState = UpdateStateType.Unknown;
        
        public EPPartInstanceLink()
        {
        }
        public EPPartInstanceLink(string id)
        {
            Id = id;
        }
        public EPPartInstanceLink(string id, OperationType op)
        {
            Id = id;
            Operation = op;
        }
        /// <summary>
        /// Operation is set to Unknown explicitly, which matches the field's default.
        /// </summary>
        public EPPartInstanceLink(EPPartInstanceProxy pi)
        {
            setPartInstance(pi);
            Operation = OperationType.Unknown;
        }
        public EPPartInstanceLink(EPPartInstanceProxy pi, OperationType op)
        {
            setPartInstance(pi);
            Operation = op;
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
        public string LinkUuid
        {
            get { return m_linkUuid; }
            set { m_linkUuid = value; }
        }
        public string ObjectId
        {
            get { return m_poetId; }
            set { m_poetId = value; }
        }
        public OperationType Operation
        {
            get { return m_operation; }
            set { m_operation = value; }
        }
        public UpdateStateType UpdateState
        {
            get { return m_updateState; }
            set { m_updateState = value; }
        }
        public EPPartInstanceProxy getPartInstance()
        {
            return m_partInstance;
        }

        /// <summary>
        /// Copies the proxy's InstanceId into Id and its GetId value into ObjectId; Uuid and
        /// LinkUuid are not set here, and passing null keeps the earlier ids.
        /// </summary>
        public void setPartInstance(EPPartInstanceProxy pi)
        {
            m_partInstance = pi;
            if (m_partInstance != null)
            {
                Id = m_partInstance.InstanceId;
                ObjectId = m_partInstance.getId();
            }
        }

        public int getOrderNumber()
        {
            return m_orderNumber;
        }

        public OperationType setOperation(string operation)
        {
            return m_operation = getOperation(operation);
        }

        /// <summary>
        /// Matching ignores case, so 'ADD' and 'Add' both give Add; any other text gives Unknown,
        /// and null throws in ToLower.
        /// </summary>
        public static OperationType getOperation(string operation)
        {
            string sOp =  operation.ToLower();

            if (sOp.Equals("add"))
                return OperationType.Add;
            else  if (sOp.Equals("cut"))
                    return OperationType.Cut;
                else if (sOp.Equals("extend"))
                        return OperationType.Extend;
                    else
                        return OperationType.Unknown;
        }

        /// <summary>
        /// Inverse of the text parser for the named operations: 'Cut' parses to Cut and formats
        /// back as 'cut'. Unknown and values outside the enum give an empty string.
        /// </summary>
        public static string getOperation(OperationType operation)
        {
            switch(operation)
            {
                case OperationType.Add:     return "add";
                case OperationType.Cut:     return "cut";
                case OperationType.Extend:  return "extend";
                case OperationType.Unknown: return "";
            }
            return "";
        }

        public OperationType getOperation()
        {
            return m_operation;
        }

        /// <summary>
        /// Maps an operation to its relation name, for example Extend to 'sb_extend'; Unknown and
        /// undefined values give an empty string.
        /// </summary>
        public static string getOperationRelation(OperationType operation)
        {
            switch (operation)
            {
                case OperationType.Add: return "sb_add";
                case OperationType.Cut: return "sb_cut";
                case OperationType.Extend: return "sb_extend";
                case OperationType.Unknown: return "";
            }
            return "";
        }
    }
}
