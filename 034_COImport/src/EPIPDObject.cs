/*
 * Serves as the base for proxies around a COM data object of type IEP_BaseDataObject. It keeps
 * three identifiers: Id from the object's GetId, ObjectId from its objectuuid attribute, and
 * ENOVIAId, which subclasses fill from their own attribute. The attribute and child methods
 * forward to the attached object and return false, null or 0 when none is attached. Most of them
 * catch exceptions and report them through COLogger.CriticalError, which makes SawErrors true for
 * the run.
 */
using System;
using ERGOPLANDOIMPLLib;
using System.Collections.Generic;

namespace COImport
{
    public class EPIPDObject
    {
        /// <summary>
        /// Being private, this constant is not replaced by the subclasses' own public IdAttribute
        /// constants, so setObject always reads objectuuid.
        /// </summary>
        private const string IdAttribute = "objectuuid";

        protected IEP_BaseDataObject m_ipdObject = null;
        protected string             m_poetId = "";
        protected string             m_objectId = "";
        protected string             m_enoviaId = "";

        protected EPIPDObject()
        { }

        protected string ENOVIAId
        {
            get { return m_enoviaId; }
            set { m_enoviaId = value; }
        }

        protected string Id
        {
            get { return m_poetId; }
            set { m_poetId = value; }
        }

        protected string ObjectId
        {
            get { return m_objectId; }
            set { m_objectId = value; }
        }

        public IEP_BaseDataObject getObject()
        {
            return m_ipdObject;
        }

        /// <summary>
        /// Attaching a non-null object overwrites Id and ObjectId at once; attaching null keeps the
        /// old ids.
        /// </summary>
        public void setObject(IEP_BaseDataObject ipdObject)
        {
            m_ipdObject = ipdObject;
            if (m_ipdObject != null)
            {
                Id       = m_ipdObject.GetId();
                ObjectId = (string)m_ipdObject.GetAttribute(IdAttribute);
            }
        }

        public string getId()
        {
            return Id;
        }
        public string getUuid()
        {
            return ObjectId;
        }

        /// <summary>
        /// attributes is passed by reference to SetAttributes, and success means that call returned
        /// without an exception.
        /// </summary>
        public bool storeObject(System.Array attributes)
        {
            if (m_ipdObject != null)
            {
                bool bSuccess = false;
                try
                    {
                        m_ipdObject.SetAttributes(ref attributes);
                        bSuccess = true;
                    }
                    catch (Exception e)
                    {
                        String sMessage;
                        if (m_poetId != "")
                            sMessage = "Exception '" + e.Message + "' occured during SetAttributes(...) on object \"" + m_poetId + "\".";
                        else
                            sMessage = "Exception '" + e.Message + "' occured during SetAttributes(...).";
                        COLogger.Instance.CriticalError(sMessage);
                    }
                return bSuccess;
            }
            else
                return false;
        }

        /// <summary>
        /// Unlike the other wrappers this one does not catch exceptions from GetAttributes, so they
        /// reach the caller; attrValues is replaced by the returned array.
        /// </summary>
        public bool loadObject(System.Array attrNames, ref System.Array attrValues)
        {
            if (m_ipdObject != null)
                {
                    attrValues = m_ipdObject.GetAttributes(ref attrNames);
                    return true;
                }
                else
                    return false;
        }

        /// <summary>
        /// Appends to the caller's list and returns its total count, including any entries present
        /// before the call; the list must not be null. On an exception the children fetched so far
        /// stay in the list. With no object or an empty list name it returns 0, whatever the list
        /// holds.
        /// </summary>
        public int getChildren(string childList, ref List<IEP_BaseDataObject> children)
        {
            if (m_ipdObject == null || childList == "")
                return 0;
            try
            {
                IEnumBaseDataObject enumChildren = m_ipdObject.GetChildren(childList);
                if (enumChildren != null)
                {
                    IEP_BaseDataObject child = enumChildren.GetSingleNext();
                    while (child != null)
                    {
                        children.Add(child);
                        child = enumChildren.GetSingleNext();
                    }
                }
            }
            catch (Exception e)
            {
                String sMessage;
                if (m_poetId != "")
                    sMessage = "Exception '" + e.Message + "' occured during fetch of GetChildren(\"" + childList + "\") on object \"" + m_poetId + "\".";
                else
                    sMessage = "Exception '" + e.Message + "' occured during fetch of GetChildren(\"" + childList + "\").";
                COLogger.Instance.CriticalError(sMessage);
            }
            return children.Count;
        }

        /// <summary>
        /// Returns whatever AddChild returned, or null when an argument is missing or the call
        /// throws.
        /// </summary>
        public IEP_BaseDataObject addChild(string childList, IEP_BaseDataObject childObj)
        {
            if (m_ipdObject == null || childObj == null || childList == "")
                return null;
            IEP_BaseDataObject newChild = null;
            try
            {
                newChild = m_ipdObject.AddChild(childList, childObj);
            }
            catch (Exception e)
            {
                String sMessage;
                if (m_poetId != "")
                    sMessage = "Exception '" + e.Message + "' occured during fetch of AddChild(\"" + childList + "\") on object \"" + m_poetId + "\".";
                else
                    sMessage = "Exception '" + e.Message + "' occured during fetch of AddChild(\"" + childList + "\").";
                COLogger.Instance.CriticalError(sMessage);
            }            
            return newChild;
        }

        /// <summary>
        /// Returns true when RemoveChild returned without an exception.
        /// </summary>
        public bool removeChild(string childList, IEP_BaseDataObject childObj)
        {
            if (m_ipdObject == null || childObj == null || childList == "")
                return false;
            bool removeSuccessFlag = false;
            try
            {
                m_ipdObject.RemoveChild(childList, childObj);
                removeSuccessFlag = true;
            }
            catch (Exception e)
            {
                String sMessage;
                if (m_poetId != "")
                    sMessage = "Exception '" + e.Message + "' occured during fetch of RemoveChild(\"" + childList + "\") on object \"" + m_poetId + "\".";
                else
                    sMessage = "Exception '" + e.Message + "' occured during fetch of RemoveChild(\"" + childList + "\").";
                COLogger.Instance.CriticalError(sMessage);
            }
            return removeSuccessFlag;
        }
    }
}
