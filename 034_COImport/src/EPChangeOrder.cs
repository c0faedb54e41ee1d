/*
 * Mirrors a manufacturing change order held in the ERGO/PLAN object store and reconciles its
 * relations with incoming data. A caller builds the order and fills its part instance links and
 * child change order links. load() reads the stored attributes and compares the stored relations
 * with those lists: a link found on both sides is dropped, and one found only in the store is
 * added and marked Existing. removeChildChangeOrders and removePartInstances detach Existing links
 * from the stored object, store() writes the text attributes, and link() attaches the status
 * relation, part instances and child orders before clearing both lists. Two hasMore/getNext/reset
 * cursor pairs walk the lists, and the nested IdMatch class supplies the search predicates.
 */
using System;
using System.Collections.Generic;
using ERGOPLANDOIMPLLib;

namespace COImport
{
    /// <summary>
    /// The stored object (m_ipdObject, getObject) and the helpers loadObject, storeObject and
    /// getChildren come from EPIPDObject; most methods here return early when no stored object is
    /// set.
    /// </summary>
    public class EPChangeOrder : EPIPDObject
    {
        /// <summary>
        /// New marks an order not yet in the store, so load and each of its steps return at once;
        /// Existing is given to links read back from the store, and only such links are detached by
        /// the remove methods.
        /// </summary>
        public enum UpdateStateType { Unknown = -1, New = 0, Existing = 1, Delete = 2 };
        public enum StatusType { Unknown = -1, InWork = 0, Available = 1, Incorporated = 2, NonIncorporated = 3, Obsolete = 4, Removed = 5 };
        public enum ModifyStateType { Unknown = -1, Invalid = 0, Unchanged = 1, Update = 2 };

        /// <summary>
        /// ClassName and RelationType both hold "mfgchangeorder", the same literal the code passes
        /// for the parent/child relation between change orders.
        /// </summary>
        public const string ClassName = "mfgchangeorder";
        public const string RelationType = "mfgchangeorder";
        public const string IdAttribute = "externalid";
        public const string ProjectAttribute = "dodefaultimpl";

        private int m_orderNumber;

        /// <summary>
        /// The string fields start as "" rather than null, which the constructors rely on when
        /// testing Uuid == "".
        /// </summary>
        private string m_uuid = "";
        private string m_name = "";
        private string m_nameShort = "";
        private string m_description = "";

        private StatusType m_status = StatusType.Unknown;
        private UpdateStateType m_updateState = UpdateStateType.Unknown;
        private ModifyStateType m_modifyState = ModifyStateType.Unknown;

        private EPCalcModelProxy m_calcModel;
        /// <summary>
        /// Stays false until isLinkedToCalcModel() is called; while false, link(EPCalcModelProxy)
        /// adds no status relation.
        /// </summary>
        private bool m_isLinkedToCalcModel = false;
        private EPChangeOrder m_parentChangeOrder;

        /// <summary>
        /// Both link lists are created lazily on first add or load and stay null until then; the
        /// readers treat null as empty and return null, false or 0.
        /// </summary>
        private List<EPChangeOrderLink> m_childChangeOrders;
        private List<EPPartInstanceLink> m_partInstances;

        /// <summary>
        /// Cursor for hasMorePartInstances/getNextPartInstance: the flag records whether m_piEnum
        /// has been started, and resetPartInstances clears it so the next hasMore call starts a
        /// fresh enumerator.
        /// </summary>
        private List<EPPartInstanceLink>.Enumerator m_piEnum;
        private bool m_piEnumInit;

        /// <summary>
        /// Same cursor scheme for the child change order list.
        /// </summary>
        private List<EPChangeOrderLink>.Enumerator m_coEnum;
        private bool m_coEnumInit;

        /// <summary>
        /// Uuid is still the initial "" when the body runs, so the check passes here and Uuid takes
        /// the ENOVIA id.
        /// </summary>
        public EPChangeOrder(string enoviaId)
        {
            ENOVIAId = enoviaId;

            if (Uuid == "")
                Uuid = enoviaId;
        }

        /// <summary>
        /// As the one-argument constructor, plus parent and status; the parent is only recorded and
        /// this order is not added to the parent's child list.
        /// </summary>
        public EPChangeOrder(string enoviaId, EPChangeOrder parentCO, StatusType st)
        {
            ENOVIAId = enoviaId;

            if (Uuid == "")
                Uuid = enoviaId;

            setParentChangeOrder(parentCO);
            Status = st;
        }

        /// <summary>
        /// Builds from a stored object. A failure reading the id attribute is logged and
        /// construction goes on with ENOVIAId left as it was. With expand true the whole stored
        /// object is taken over through setObject; otherwise only its store Id is kept. A null
        /// ipdObj leaves every field at its default.
        /// </summary>
        public EPChangeOrder(IEP_BaseDataObject ipdObj, bool expand)
        {
            if (ipdObj != null)
            {
                try
                {
                    ENOVIAId = (string)ipdObj.GetAttribute(IdAttribute);
                }
                catch (Exception e)
                {
                    string s = "Exception '" + e.Message + "' occured in C'tor EPChangeOrder(\"" + ipdObj + "\").";
                    COLogger.Instance.Log(s);
                }

                if (expand)
                    // Initialize from ERGO/PLAN ipd-object
                    setObject(ipdObj);

                else
                    Id = ipdObj.GetId();
            }
        }

        public string Uuid
        {
            get { return m_uuid; }
            set { m_uuid = value; }
        }

        public string Name
        {
            get { return m_name; }
            set { m_name = value; }
        }

        public string NameShort
        {
            get { return m_nameShort; }
            set { m_nameShort = value; }
        }

        public string ExternalId
        {
            get { return ENOVIAId; }
            set { ENOVIAId = value; }
        }

        public string Description
        {
            get { return m_description; }
            set { m_description = value; }
        }

        public StatusType Status
        {
            get { return m_status; }
            set { m_status = value; }
        }

        public UpdateStateType UpdateState
        {
            get { return m_updateState; }
            set { m_updateState = value; }
        }

        public ModifyStateType ModifyState
        {
            get { return m_modifyState; }
            set { m_modifyState = value; }
        }

        //
        // relations
        //

        public void isLinkedToCalcModel()
        {
            // Sets the flag that link(EPCalcModelProxy) requires; nothing in this class clears it
            // again.
            m_isLinkedToCalcModel = true;
        }

        public StatusType setStatus(string status)
        {
            // Stores and returns the parsed value; text that matches no status sets Unknown, which
            // later makes link(EPCalcModelProxy) return early.
            return m_status = getStatus(status);
        }

        public static StatusType getStatus(string status)
        {
            // Matching is case-insensitive through ToLower, and a null argument throws here.
            // Example: "Non-Incorporated" becomes "non-incorporated" and gives NonIncorporated,
            // while "in-work" matches nothing and gives Unknown.
            string s = status.ToLower();

            if (s.Equals("inwork") || s.Equals("in work"))
            {
                return StatusType.InWork;
            }

            if (s.Equals("available"))
            {
                return StatusType.Available;
            }

            if (s.Equals("incorporated"))
            {
                return StatusType.Incorporated;
            }

            if (s.Equals("non-incorporated") || s.Equals("nonincorporated"))
            {
                return StatusType.NonIncorporated;
            }

            if (s.Equals("obsolete"))
            {
                return StatusType.Obsolete;
            }

            if (s.Equals("removed"))
            {
                return StatusType.Removed;
            }

            return StatusType.Unknown;
        }

        public static string getStatus(StatusType status)
        {
            // Each string returned here parses back to the same status through getStatus(string),
            // e.g. NonIncorporated gives "non-incorporated"; Unknown and any unnamed value give
            // "".
            switch (status)
            {
                case StatusType.InWork:
                    return "in work";

                case StatusType.Available:
                    return "available";

                case StatusType.Incorporated:
                    return "incorporated";

                case StatusType.NonIncorporated:
                    return "non-incorporated";

                case StatusType.Obsolete:
                    return "obsolete";

                case StatusType.Removed:
                    return "removed";

                case StatusType.Unknown:
                default:
                    return "";
            }
        }

        public StatusType getStatus()
        {
            return m_status;
        }

        public UpdateStateType setUpdateState(string updateStateString)
        {
            return m_updateState = getUpdateState(updateStateString);
        }

        public static UpdateStateType getUpdateState(string updateStateString)
        {
            // Case-insensitive, and null throws. "update" and "unchanged" collapse into Existing
            // together with "existing"; only "new" and "delete" give the other two states.
            string s = updateStateString.ToLower();

            if (s.Equals("new"))
                return UpdateStateType.New;

            if (s.Equals("delete"))
                return UpdateStateType.Delete;

            if (s.Equals("existing") || s.Equals("update") || s.Equals("unchanged"))
                return UpdateStateType.Existing;

            return UpdateStateType.Unknown;
        }

        public static string getUpdateState(UpdateStateType updateState)
        {
            // Only New and Delete produce text; Existing returns "" like Unknown, so
            // getUpdateState(getUpdateState(UpdateStateType.Existing)) yields Unknown, not
            // Existing.
            switch (updateState)
            {
                case UpdateStateType.New:
                    return "new";

                case UpdateStateType.Delete:
                    return "delete";

                case UpdateStateType.Existing:
                    return "";

                case UpdateStateType.Unknown:
                default:
                    return "";
            }
        }

        public UpdateStateType getUpdateState()
        {
            return m_updateState;
        }

        public int getOrderNumber()
        {
            return m_orderNumber;
        }

        public void addChildChangeOrder(EPChangeOrder co)
        {
            // A null order is ignored. The order is wrapped in a new link with no duplicate check,
            // so adding the same order twice gives two links.
            if (co == null)
                return;

            if (m_childChangeOrders == null)
                m_childChangeOrders = new List<EPChangeOrderLink>();

            EPChangeOrderLink col = new EPChangeOrderLink(co);
            m_childChangeOrders.Add(col);
        }

        public void addChildChangeOrder(EPChangeOrderLink col)
        {
            // The given link is added as is; null is ignored.
            if (col == null)
                return;

            if (m_childChangeOrders == null)
                m_childChangeOrders = new List<EPChangeOrderLink>();

            m_childChangeOrders.Add(col);
        }

        public void addChildChangeOrder(string id)
        {
            // Creates a link that knows only the id; an empty id is ignored.
            if (id == "")
                return;

            if (m_childChangeOrders == null)
                m_childChangeOrders = new List<EPChangeOrderLink>();

            EPChangeOrderLink col = new EPChangeOrderLink(id);
            m_childChangeOrders.Add(col);
        }

        public EPChangeOrderLink getChildChangeOrder(string ccoId)
        {
            if (m_childChangeOrders == null)
                return null;

            // Returns the first link whose Id equals ccoId under ordinal, case-sensitive string
            // equality, or null.
            IdMatch m = new IdMatch(ccoId);
            return m_childChangeOrders.Find(m.Compare);
        }

        public bool deleteChildChangeOrder(EPChangeOrderLink ccol)
        {
            // Removes the first entry that List.Remove finds equal to ccol; false when absent or
            // when the list was never created.
            if (m_childChangeOrders == null)
                return false;

            return m_childChangeOrders.Remove(ccol);
        }

        /// <summary>
        /// Detaches from the stored object each child whose link is Existing, as
        /// loadChildChangeOrders marks those it reads back; the links themselves stay in the list.
        /// Returns 0 without a list or stored object.
        /// </summary>
        public int removeChildChangeOrders()
        {
            if (m_childChangeOrders == null)
                return 0;

            IEP_BaseDataObject parent = getObject();
            if (parent == null)
                return 0;

            int count = 0;
            foreach (EPChangeOrderLink col in m_childChangeOrders)
            {
                if (col.UpdateState == UpdateStateType.Existing)
                {
                    EPChangeOrder child = col.getChangeOrder();
                    if (child != null)
                    {
                        IEP_BaseDataObject childObj = child.getObject();
                        if (childObj != null)
                        {
                            try
                            {
                                parent.RemoveChild("mfgchangeorder", childObj);
                                // The count covers only RemoveChild calls that succeeded; a
                                // failure is logged as a critical error and the loop goes on with
                                // the next link.
                                count++;

                                string t = "Change order '" + child.Name + "' removed from parent change order '" + ExternalId + "'.";
                                COLogger.Instance.Trace(t, "links");
                            }
                            catch (Exception e)
                            {
                                string u = "Exception '" + e.Message + "' occured during execution of RemoveChild(\"mfgchangeorder\", [CO] "
                                     + child.Id + ") on change order '" + ExternalId + "'.";
                                COLogger.Instance.CriticalError(u);
                            }
                        }
                    }
                }
            }

            return count;
        }

        /// <summary>
        /// Must be called before each getNextChildChangeOrder; the first call starts the
        /// enumerator. Once it returns false the flag stays set, so further calls keep returning
        /// false until resetChildChangeOrders. Changing the list during an open walk makes MoveNext
        /// throw InvalidOperationException.
        /// </summary>
        public bool hasMoreChildChangeOrders()
        {
            if (m_childChangeOrders == null)
                return false;

            if (!m_coEnumInit)
            {
                m_coEnum = m_childChangeOrders.GetEnumerator();
                m_coEnumInit = true;
            }

            return m_coEnum.MoveNext();
        }

        public EPChangeOrderLink getNextChildChangeOrder()
        {
            if (m_childChangeOrders == null)
                return null;

            // Returns the element the last hasMoreChildChangeOrders call moved to; it does not
            // advance.
            return m_coEnum.Current;
        }

        public void resetChildChangeOrders()
        {
            // Only clears the flag; the old enumerator is replaced on the next
            // hasMoreChildChangeOrders call.
            m_coEnumInit = false;
        }

        public List<EPChangeOrderLink> getChildChangeOrders()
        {
            // Returns the live list, or null if none exists; changes made through it act on this
            // order directly.
            return m_childChangeOrders;
        }
        //
        // Parent/child relation
        //

        public EPChangeOrder getParentChangeOrder()
        {
            return m_parentChangeOrder;
        }

        public void setParentChangeOrder(EPChangeOrder co)
        {
            // Records the parent only; co's child list is not updated.
            m_parentChangeOrder = co;
        }

        public EPCalcModelProxy getCalcModel()
        {
            return m_calcModel;
        }

        public void setCalcModel(EPCalcModelProxy cm)
        {
            m_calcModel = cm;
        }

        public int countPartInstances()
        {
            if (m_partInstances == null)
                return 0;

            return m_partInstances.Count;
        }

        public EPPartInstanceLink addPartInstance(string piId, EPPartInstanceLink.OperationType op)
        {
            // Unknown is rejected with null. Otherwise a new link is appended and returned without
            // checking for one with the same id and operation.
            if (op == EPPartInstanceLink.OperationType.Unknown)
                return null;

            if (m_partInstances == null)
                m_partInstances = new List<EPPartInstanceLink>();

            if (m_partInstances != null)
            {
                EPPartInstanceLink pil = new EPPartInstanceLink(piId, op);
                m_partInstances.Add(pil);
                return pil;
            }

            return null;
        }

        public int addPartInstance(EPPartInstanceLink pil)
        {
            // Returns the list size after the add, or -1 for a null link.
            if (pil == null)
                return -1;

            if (m_partInstances == null)
                m_partInstances = new List<EPPartInstanceLink>();

            if (m_partInstances != null)
                m_partInstances.Add(pil);

            return m_partInstances.Count;
        }

        public EPPartInstanceLink getPartInstance(string piId, EPPartInstanceLink.OperationType op)
        {
            if (m_partInstances == null)
                return null;

            // With op Unknown, IdMatch matches on id alone, so the first link with that id under
            // any operation is returned; any other op needs both id and operation to match.
            IdMatch m = new IdMatch(piId, op);
            return m_partInstances.Find(m.Compare);
        }

        public bool usesPartInstance(string piId, EPPartInstanceLink.OperationType op)
        {
            if (m_partInstances == null)
                return false;

            // Same matching as getPartInstance, reporting only whether a match exists.
            IdMatch m = new IdMatch(piId, op);
            return m_partInstances.Exists(m.Compare);
        }

        public bool deletePartInstance(EPPartInstanceLink pil)
        {
            // Removes the first entry List.Remove finds equal to pil; false when absent or when
            // the list was never created.
            if (m_partInstances == null)
                return false;

            return m_partInstances.Remove(pil);
        }

        /// <summary>
        /// op chooses the relation; the Existing links loaded from that relation are removed from
        /// it.
        /// </summary>
        public int removePartInstances(EPPartInstanceLink.OperationType op)
        {
            if (m_partInstances == null)
                return 0;

            IEP_BaseDataObject parent = getObject();
            if (parent == null)
                return 0;

            int count = 0;
            foreach (EPPartInstanceLink pil in m_partInstances)
            {
                // Only links marked Existing, as loadPartInstances marks the ones it reads back,
                // are detached; the links stay in the list.
                if (pil.UpdateState == EPPartInstanceLink.UpdateStateType.Existing && pil.Operation == op)
                {
                    EPPartInstanceProxy pi = pil.getPartInstance();
                    if (pi != null)
                    {
                        IEP_BaseDataObject piObj = pi.getObject();
                        if (piObj != null)
                        {
                            string opRelType = EPPartInstanceLink.getOperationRelation(op);
                            try
                            {
                                parent.RemoveChild(opRelType, piObj);
                                count++;

                                string t = "Change order '" + Name + "' removed from part instance '" + pi.InstanceId + "'.";
                                COLogger.Instance.Trace(t, "links");
                            }
                            catch (Exception e)
                            {
                                string s = "Exception '" + e.Message + "' occured during execution of RemoveChild(\"" + opRelType + "\", [PI] "
                                     + pi.InstanceId + ") on change order '" + ExternalId + "'.";
                                COLogger.Instance.CriticalError(s);
                            }
                        }
                    }
                }
            }
            // Counts only successful RemoveChild calls; a failed one is logged as a critical error
            // and skipped.
            return count;
        }

        /// <summary>
        /// Same cursor rules as hasMoreChildChangeOrders: call before each getNextPartInstance, and
        /// reset after a walk or later calls keep returning false.
        /// </summary>
        public bool hasMorePartInstances()
        {
            if (m_partInstances == null)
                return false;

            if (!m_piEnumInit)
            {
                m_piEnum = m_partInstances.GetEnumerator();
                m_piEnumInit = true;
            }

            return m_piEnum.MoveNext();
        }

        public EPPartInstanceLink getNextPartInstance()
        {
            if (m_partInstances == null)
                return null;

            return m_piEnum.Current;
        }

        public void resetPartInstances()
        {
            m_piEnumInit = false;
        }

        public List<EPPartInstanceLink> getPartInstances()
        {
            return m_partInstances;
        }

        public List<EPPartInstanceLink> getPartInstances(EPPartInstanceLink.OperationType op)
        {
            if (m_partInstances == null)
                return null;

            // FindAll returns a new list, empty when nothing matches, and null only when no list
            // exists. Unlike IdMatch, Unknown here matches only links whose Operation is Unknown.
            return m_partInstances.FindAll(delegate(EPPartInstanceLink p) { return p.Operation == op; });
        }

        /// <summary>
        /// Names the relation under which link(EPCalcModelProxy) hangs this order below the calc
        /// model; an empty result makes that method log a critical error.
        /// </summary>
        public static string getStatusRelation(StatusType status)
        {
            switch (status)
            {
                case StatusType.Available:
                    return "sb_available";

                case StatusType.Incorporated:
                    return "sb_incorporated";

                case StatusType.InWork:
                    return "sb_inwork";

                case StatusType.NonIncorporated:
                    return "sb_notincorporated";

                case StatusType.Obsolete:
                    return "sb_obsolete";

                case StatusType.Removed:
                    return "sb_removed";

                case StatusType.Unknown:
                default:
                    return "";
            }
        }

        //
        // I/O
        //

        public void load()
        {
            // A New order has nothing stored to read; each load step repeats this check, so the
            // steps can also be called one by one.
            if (UpdateState == UpdateStateType.New)
                return;

            loadAttributes();
            // Runs loadPartInstances once for every OperationType whose value lies between Add and
            // Extend inclusive. Reordering that enum changes which relations are loaded.
            for (EPPartInstanceLink.OperationType op = EPPartInstanceLink.OperationType.Add; op <= EPPartInstanceLink.OperationType.Extend; op++)
                loadPartInstances(op);
            // Child change orders are read last; each child found only in the store is constructed
            // with expand true.
            loadChildChangeOrders();
        }

        public void loadAttributes()
        {
            if (UpdateState == UpdateStateType.New)
                return;

            if (m_ipdObject == null)
                return;

            // names and values must have the same row count and order: the value for names[i] is
            // read from values[i, 1]. Adding an attribute means growing both arrays and adding a
            // read below.
            Array names = Array.CreateInstance(typeof(string), 5);
            Array values = Array.CreateInstance(typeof(Object), 5, 2);
            names.SetValue("note", 0);
            names.SetValue(IdAttribute, 1);
            names.SetValue("name", 2);
            names.SetValue("nameshort", 3);
            names.SetValue("objectuuid", 4);

            loadObject(names, ref values);

            Description = values.GetValue(0, 1).ToString();
            ENOVIAId = values.GetValue(1, 1).ToString();
            Name = values.GetValue(2, 1).ToString();
            NameShort = values.GetValue(3, 1).ToString();
            // objectuuid goes to ObjectId; Uuid is not assigned here and keeps the value set at
            // construction.
            ObjectId = values.GetValue(4, 1).ToString();            
        }

        /// <summary>
        /// Compares the stored children under the relation for op with the links of that op. The
        /// list is created before the op is checked, so an invalid op still leaves an empty list
        /// behind.
        /// </summary>
        public void loadPartInstances(EPPartInstanceLink.OperationType op)
        {
            if (UpdateState == UpdateStateType.New)
                return;

            if (m_ipdObject == null)
                return;

            if (m_partInstances == null)
                m_partInstances = new List<EPPartInstanceLink>();

            string rel = EPPartInstanceLink.getOperationRelation(op);
            if (rel == "")
            {
                // Invalid operation
                return;
            }

            // Load part instance children ...
            List<IEP_BaseDataObject> children = new List<IEP_BaseDataObject>();
            // getChildren fills children through the ref argument and returns how many it found;
            // zero skips the comparison.
            int count = getChildren(rel, ref children);
            if (count > 0)
            {
                string backupId;
                string id;
                EPPartInstanceLink pil;

                foreach (IEP_BaseDataObject BDOChild in children)
                {
                    // Retrieve attributes ...
                    try
                    {
                        // A child whose store id or vpm_instanceid2 attribute cannot be read gets
                        // id "" and is skipped below.
                        backupId = BDOChild.GetId();
                        id = (string)BDOChild.GetAttribute("vpm_instanceid2");
                    }
                    catch
                    {
                        backupId = "";
                        id = "";
                    }

                    if (id != "")
                    {
                        // Example: the list holds A and B for Add, and the store holds B and C
                        // under the Add relation. B is found and removed as needing no change, C
                        // is added as Existing, and the list ends with A and C.
                        pil = getPartInstance(id, op);
                        if (pil == null)
                        {
                            pil = new EPPartInstanceLink(id);

                            pil.ObjectId = backupId;
                            pil.Operation = op;
                            pil.UpdateState = EPPartInstanceLink.UpdateStateType.Existing;

                            // A second stored child with the same id finds the link made for the
                            // first and removes it again.
                            addPartInstance(pil);
                        }
                        else
                            deletePartInstance(pil);
                    }
                }
            }

            children.Clear();
        }

        /// <summary>
        /// Same comparison as loadPartInstances, for the "mfgchangeorder" relation, keyed on the
        /// externalid attribute.
        /// </summary>
        public void loadChildChangeOrders()
        {
            if (UpdateState == UpdateStateType.New)
                return;

            if (m_ipdObject == null)
                return;

            if (m_childChangeOrders == null)
                m_childChangeOrders = new List<EPChangeOrderLink>();

            // Load child change orders ...
            List<IEP_BaseDataObject> children = new List<IEP_BaseDataObject>();
            int count = getChildren("mfgchangeorder", ref children);
            if (count > 0)
            {
                string backupId;
                string id;
                EPChangeOrderLink col;
                EPChangeOrder co;

                foreach (IEP_BaseDataObject BDOChild in children)
                {
                    // Retrieve attributes ...
                    try
                    {
                        backupId = BDOChild.GetId();
                        id = (string)BDOChild.GetAttribute(IdAttribute);
                    }
                    catch
                    {
                        backupId = "";
                        id = "";
                    }

                    if (id != "")
                    {
                        col = getChildChangeOrder(id);
                        if (col == null)
                        {
                            // Create EPChangeOrder
                            co = new EPChangeOrder(BDOChild, true);

                            // Add to child change orders
                            col = new EPChangeOrderLink(co);

                            col.ObjectId = backupId;
                            // The link's Id is set to the externalid read above, so
                            // getChildChangeOrder finds this link by that id.
                            col.Id = id;
                            col.UpdateState = EPChangeOrder.UpdateStateType.Existing;

                            addChildChangeOrder(col);
                        }
                        else
                            deleteChildChangeOrder(col);
                    }
                }
            }

            children.Clear();
        }

        /// <summary>
        /// Writes four text attributes as a name/value table, names in column 0 and values in
        /// column 1; status, object uuid and relations are not written here. Nothing is written
        /// without a stored object.
        /// </summary>
        public void store()
        {
            if (m_ipdObject == null)
                return;

            Array names = Array.CreateInstance(typeof(object), 4, 2);
            names.SetValue("note", 0, 0);
            names.SetValue(IdAttribute, 1, 0);
            names.SetValue("name", 2, 0);
            names.SetValue("nameshort", 3, 0);
            names.SetValue(Description, 0, 1);
            names.SetValue(ENOVIAId, 1, 1);
            names.SetValue(Name, 2, 1);
            names.SetValue(NameShort, 3, 1);

            storeObject(names);
        }

        //
        // Link
        //

        public void link()
        {
            // Link object to calc model
            link(m_calcModel);

            // Link object to child part instances
            if (m_partInstances != null)
            {
                // Each link is attached under its own operation; a null proxy from getPartInstance
                // is ignored by link(pi, op).
                foreach (EPPartInstanceLink pil in m_partInstances)
                {
                    EPPartInstanceProxy pi = pil.getPartInstance();
                    link(pi, pil.Operation);
                }
                // Clearing after linking means a second link() call attaches nothing more and an
                // open part instance cursor can no longer advance. Failures inside the overloads
                // are logged there and do not stop the clearing.
                m_partInstances.Clear();
            }

            // Link child change orders
            if (m_childChangeOrders != null)
            {
                foreach (EPChangeOrderLink col in m_childChangeOrders)
                {
                    EPChangeOrder co = col.getChangeOrder();
                    link(co);
                }
                // As with part instances, the child links are cleared whether or not each AddChild
                // succeeded.
                m_childChangeOrders.Clear();
            }
        }

        /// <summary>
        /// Hangs this order under the calc model through the relation for its status, with the calc
        /// model as parent. Returns silently without a stored object, with Unknown status, or
        /// before isLinkedToCalcModel() has been called.
        /// </summary>
        public void link(EPCalcModelProxy cm)
        {
            if (m_ipdObject == null)
                return;

            if (Status == StatusType.Unknown)
                return;

            if (!m_isLinkedToCalcModel)
            {
                // This change order does not have a status relation in the calc file;
                // It can thus not be linked.
                return;
            }

            if (cm != null)
            {
                IEP_BaseDataObject cmObj = cm.getObject();
                if (cmObj != null)
                {
                    string statusRel = getStatusRelation(Status);
                    if (statusRel != "")
                    {
                        try
                        {
                            cmObj.AddChild(statusRel, m_ipdObject);
                        }
                        catch (Exception e)
                        {
                            // A message ending in the already-exists code means the relation is in
                            // place; it is swallowed without a trace, and any other failure is a
                            // critical error.
                            if (!e.Message.EndsWith(COLogger.ComErrors.E_SIMPLE_RELATIONSHIP_ALREADY_EXISTS))
                            {
                                string s = "Exception '" + e.Message + "' occured during execution of AddChild(\"" + statusRel + "\", [CO] "
                                     + ENOVIAId + ") on calc model '" + cm.ExternalId + "'.";
                                COLogger.Instance.CriticalError(s);
                            }
                        }
                    }
                    else
                    {
                        // Reached only for a status outside the named values, since Unknown
                        // returned earlier.
                        string s = "Unknown status/relation type '" + Status + "' for change order '" + ENOVIAId + "'.";
                        COLogger.Instance.CriticalError(s);
                    }
                }
            }
        }

        /// <summary>
        /// Here this order is the parent and the part instance the child, under the relation named
        /// for op; a relation already present is traced, not reported as an error.
        /// </summary>
        public void link(EPPartInstanceProxy pi, EPPartInstanceLink.OperationType op)
        {
            if (m_ipdObject == null)
                return;

            if (pi != null)
            {
                IEP_BaseDataObject piObj = pi.getObject();
                if (piObj != null)
                {
                    string opRelType = EPPartInstanceLink.getOperationRelation(op);
                    if (opRelType != "")
                    {
                        try
                        {
                            // Link the part instance's add/change/delete relation to this change order
                            m_ipdObject.AddChild(opRelType, piObj);

                            string t = "Change order '" + Name + "' linked '" + EPPartInstanceLink.getOperation(op) + "' to part instance '" + pi.InstanceId + "'.";
                            COLogger.Instance.Trace(t, "links");
                        }
                        catch (Exception e)
                        {
                            if (!e.Message.EndsWith(COLogger.ComErrors.E_SIMPLE_RELATIONSHIP_ALREADY_EXISTS))
                            {
                                string s = "Exception '" + e.Message + "' occured during execution of AddChild(\"" + opRelType + "\", [PI] "
                                     + pi.InstanceId + ") on change order '" + ENOVIAId + "'.";
                                COLogger.Instance.CriticalError(s);
                            }
                            else
                            {
                                string t = "Change order '" + Name + "' already linked '" + EPPartInstanceLink.getOperation(op) + "' to part instance '" + pi.InstanceId + "'.";
                                COLogger.Instance.Trace(t, "links");
                            }
                        }
                    }
                    else
                    {
                        string s = "Unknown operation/relation type '" + op.ToString() + "' for part instance '" + pi.InstanceId + "' on change order '" + ENOVIAId + "'.";
                        COLogger.Instance.CriticalError(s);
                    }
                }
            }
        }

        /// <summary>
        /// Attaches co as a child of this order under "mfgchangeorder", with the same
        /// already-exists handling as the part instance overload.
        /// </summary>
        public void link(EPChangeOrder co)
        {
            if (m_ipdObject == null)
                return;

            if (co != null)
            {
                IEP_BaseDataObject coObj = co.getObject();
                if (coObj != null)
                {
                    string r = "mfgchangeorder";
                    try
                    {
                        m_ipdObject.AddChild(r, coObj);

                        string t = "Change order '" + co.Name + "' linked to parent change order '" + ExternalId + "'.";
                        COLogger.Instance.Trace(t, "links");
                    }
                    catch (Exception e)
                    {
                        if (!e.Message.EndsWith(COLogger.ComErrors.E_SIMPLE_RELATIONSHIP_ALREADY_EXISTS))
                        {
                            string s = "Exception '" + e.Message + "' occured during execution of AddChild(\"" + r + "\", [CO] "
                                 + co.ExternalId + ") on change order '" + ExternalId + "'.";
                            COLogger.Instance.CriticalError(s);
                        }
                        else
                        {
                            string t = "Change order '" + co.Name + "' already linked to parent change order '" + ExternalId + "'.";
                            COLogger.Instance.Trace(t, "links");
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Logs the order, its status and both link lists. The walks use the shared cursors and
        /// reset them at the end, so a walk a caller left open is continued from its position here
        /// and is not resumable afterwards.
        /// </summary>
        public void dump(bool header)
        {
            string s;

            if (header)
            {
                s = "---- ChangeOrder (" + ENOVIAId + ") ----";
                COLogger.Instance.Log(s);
            }

            s = Uuid + " ";
            s += Name;
            COLogger.Instance.Log(s);

            // No status line is written while the status is Unknown.
            if (Status != StatusType.Unknown)
            {
                s = "    status=";
                s += getStatus(Status);
                COLogger.Instance.Log(s);
            }

            while (hasMoreChildChangeOrders())
            {
                EPChangeOrderLink col = getNextChildChangeOrder();
                s = "    -> [CO] ";
                s += col.Uuid;
                EPChangeOrder child = col.getChangeOrder();
                // A link built only from an id may have no change order behind it; then only its
                // Uuid is logged.
                if (child != null)
                {
                    s += "  ";
                    s += child.Name;
                }
                COLogger.Instance.Log(s);
            }
            resetChildChangeOrders();

            while (hasMorePartInstances())
            {
                EPPartInstanceLink pil = getNextPartInstance();
                // The operation is shown in brackets, e.g. "    -> [op] uuid  name".
                s = "    -> [" + EPPartInstanceLink.getOperation(pil.getOperation()) + "] ";
                s += pil.Uuid;
                EPPartInstanceProxy pi = pil.getPartInstance();
                if (pi != null)
                {
                    s += "  ";
                    s += pi.Name;
                }
                COLogger.Instance.Log(s);
            }
            resetPartInstances();
        }

        //
        // Helper classes
        //

        private class IdMatch
        {
            /// <summary>
            /// Holds the search key for List.Find, Exists and FindAll; each Compare overload is
            /// passed as a method group and converts to the matching Predicate type.
            /// </summary>
            private string m_id;
            private EPPartInstanceLink.OperationType m_operation;

            public IdMatch(string id)
            {
                m_id = id;
                // Unknown here means "any operation" to Compare(EPPartInstanceLink).
                m_operation = EPPartInstanceLink.OperationType.Unknown;
            }

            public IdMatch(string id, EPPartInstanceLink.OperationType op)
            {
                m_id = id;
                m_operation = op;
            }

            public bool Compare(EPPartInstanceLink pil)
            {
                if (m_operation == EPPartInstanceLink.OperationType.Unknown)
                {
                    if (pil.Id == m_id)
                        return true;
                    else
                        return false;
                }
                else
                {
                    if (pil.Id == m_id && pil.Operation == m_operation)
                        return true;
                    else
                        return false;
                }
            }

            /// <summary>
            /// m_operation is ignored: change order links match on Id alone, with ordinal string
            /// equality.
            /// </summary>
            public bool Compare(EPChangeOrderLink ccol)
            {
                if (ccol.Id == m_id)
                    return true;
                return false;
            }
        }
    }
}
