/*
 * Keeps one process-wide map of change orders keyed by uuid, a first-in first-out queue of ids
 * still to be loaded, and a walk over the map that can be resumed. Callers drain the queue by
 * pairing getNextUnloadedChangeOrderId, which only peeks, with removeUnloadedChangeOrderId. They
 * walk the map by calling hasMoreChangeOrders before each getNextChangeOrder. ResetCOCache clears
 * both collections and restarts the walk.
 */
using System;
using System.Collections.Generic;

namespace COImport
{
    public sealed class EPChangeOrderCache
    {
        private Dictionary<string, EPChangeOrder> m_changeOrders;
        private Queue<string> m_changeOrdersToLoad;
        /// <summary>
        /// Dictionary's enumerator is a struct held in a mutable field, so MoveNext advances this
        /// stored copy; adding to the map while a walk is open makes the next MoveNext throw
        /// InvalidOperationException.
        /// </summary>
        private Dictionary<string, EPChangeOrder>.Enumerator m_coEnum;
        bool m_coEnumInit;

        public static EPChangeOrderCache Instance
        {
            get
            {
                return COCacheInstance.m_instance;
            }
        }

        private EPChangeOrderCache()
        { 
            m_changeOrders = new Dictionary<string, EPChangeOrder>();
            m_changeOrdersToLoad = new Queue<string>();
        }

        public int readChangeOrders()
        {
            int nCount = 0;
            nCount += 1;
            return nCount;
        }

        public EPChangeOrder findChangeOrder(string uuid)
        {
            if (m_changeOrders.ContainsKey(uuid))
            {
                return m_changeOrders[uuid];
            }
            else
                return null;
        }

        /// <summary>
        /// Returns the cached order, or creates and caches an empty one, so repeated calls with the
        /// same uuid yield the same object.
        /// </summary>
        public EPChangeOrder getChangeOrder(string uuid)
        {
            if (m_changeOrders.ContainsKey(uuid))
            {
                return m_changeOrders[uuid];
            }
            else
                return newChangeOrder(uuid);
        }

        public EPChangeOrder newChangeOrder(string uuid)
        {
            EPChangeOrder co = new EPChangeOrder(uuid);
            // Add throws ArgumentException if the uuid is already cached and ArgumentNullException
            // for null, so getChangeOrder is the call to use when the uuid may already exist.
            m_changeOrders.Add(uuid,co);
            return co;
        }

        public int addUnloadedChangeOrderId(string id)
        {
           // Duplicates are checked only against ids still waiting, using a linear scan; an id
           // that was already removed can be queued again.
           if (!m_changeOrdersToLoad.Contains(id))
           {
               m_changeOrdersToLoad.Enqueue(id);
           }
           return m_changeOrdersToLoad.Count;
        }

        public string getNextUnloadedChangeOrderId()
        {
            if (m_changeOrdersToLoad.Count > 0)
            {
                return m_changeOrdersToLoad.Peek();
            }
            return "";
        }

        public void removeUnloadedChangeOrderId()
        {
            if (m_changeOrdersToLoad.Count > 0)
            {
                m_changeOrdersToLoad.Dequeue();
            }
        }

        /// <summary>
        /// The first call after construction, resetChangeOrders or ResetCOCache starts a new
        /// enumerator, and each call advances it one step.
        /// </summary>
        public bool hasMoreChangeOrders()
        {
            if (m_changeOrders == null)
                return false;
            if (!m_coEnumInit)
            {
                m_coEnum = m_changeOrders.GetEnumerator();
                m_coEnumInit = true;
            }
            return m_coEnum.MoveNext();
        }
        public EPChangeOrder getNextChangeOrder()
        {
            if (m_changeOrders == null)
                return null;
            // Valid only after hasMoreChangeOrders has returned true; otherwise Current holds no
            // entry.
            return m_coEnum.Current.Value;
        }

        public void resetChangeOrders()
        {
            m_coEnumInit = false;
        }
        public int dump()
        {
            string sLine = "---- ChangeOrders (";
            if (m_changeOrders == null)
                sLine += "none";
            else
                sLine += m_changeOrders.Count;
            sLine += ") ----";
            COLogger.Instance.Log(sLine);

            if (m_changeOrders == null)
                return 0;

            Dictionary<string, EPChangeOrder>.Enumerator coEnum = m_changeOrders.GetEnumerator();
            while (coEnum.MoveNext())
            {
                EPChangeOrder co = coEnum.Current.Value;
                if (co != null)
                {
                    co.dump(false);
                }
            }

            return m_changeOrders.Count;
        }

        public void ResetCOCache()
        {
            m_coEnumInit = false;
            m_changeOrders.Clear();
            m_changeOrdersToLoad.Clear();
        }

        private class COCacheInstance
        {
            //Explicit static constructor to tell C# compiler not to mark type as beforefieldinit
            static COCacheInstance()
            { }

            internal static readonly EPChangeOrderCache m_instance = new EPChangeOrderCache();
        }
    }
}
