/*
 * Keeps one process-wide map of part instance proxies keyed by ENOVIA instance id, plus a first-in
 * first-out queue of ids still to be loaded. getPartInstance returns the cached proxy or creates a
 * bare one from the id. Callers drain the queue by pairing getNextUnloadedPartInstanceId, which
 * only peeks, with removeUnloadedNextPartInstanceId. dump reports either the loaded proxies or the
 * ids still waiting.
 */
using System;
using System.Collections.Generic;

namespace COImport
{
    public sealed class EPPartInstanceProxyCache
    {
        private Dictionary<string, EPPartInstanceProxy> m_partInstances;
        private Queue<string> m_partInstancesToLoad;

        public static EPPartInstanceProxyCache Instance
        {
            get
            {
                return PIPCacheInstance.m_instance;
            }
        }

        private EPPartInstanceProxyCache()
        {
            m_partInstances = new Dictionary<string, EPPartInstanceProxy>();
            m_partInstancesToLoad = new Queue<string>();
        }

        public EPPartInstanceProxy findPartInstance(string enoviaId)
        {
            if (m_partInstances.ContainsKey(enoviaId))
            {
                return m_partInstances[enoviaId];
            }
            else
                return null;
        }

        public EPPartInstanceProxy getPartInstance(string enoviaId)
        {
            if (m_partInstances.ContainsKey(enoviaId))
            {
                return m_partInstances[enoviaId];
            }
            else
                return newPartInstance(enoviaId);
        }

        public EPPartInstanceProxy newPartInstance(string enoviaId)
        {
            EPPartInstanceProxy pi = new EPPartInstanceProxy(enoviaId);
            // Add throws ArgumentException when the id is already cached, so getPartInstance is
            // the call to use when it may already exist.
            m_partInstances.Add(enoviaId, pi);
            return pi;
        }

        public int addUnloadedPartInstanceId(string id)
        {
            // Checked only against ids still queued, using a linear scan, so an id that was
            // already removed can be queued again; the queue length after the call is returned.
            if (!m_partInstancesToLoad.Contains(id))
            {
                m_partInstancesToLoad.Enqueue(id);
            }
            return m_partInstancesToLoad.Count;
        }

        public string getNextUnloadedPartInstanceId()
        {
            if (m_partInstancesToLoad.Count > 0)
            {
                return m_partInstancesToLoad.Peek();
            }
            // An empty string signals an empty queue, so an empty id at the head of the queue
            // looks the same as no id.
            return "";
        }

        public void removeUnloadedNextPartInstanceId()
        {
            if (m_partInstancesToLoad.Count > 0)
            {
                m_partInstancesToLoad.Dequeue();
            }
        }

        /// <summary>
        /// Empties the queue of ids still to be loaded; the cached proxies stay.
        /// </summary>
        public void resetUnloadedPartInstanceIds()
        {
            m_partInstancesToLoad.Clear();
        }

        /// <summary>
        /// With loaded true it lists the cached proxies and returns their count; with false it
        /// lists the queued ids, each marked '(?)'. Empty ids are skipped in the listing but still
        /// counted: a queue of 'A', '' and 'B' shows 3 in the header and prints two lines.
        /// </summary>
        public int dump(bool loaded)
        {
            string sLine = "---- PartInstances (";
            if (loaded)
            {
                if (m_partInstances == null)
                    sLine += "none";
                else
                    sLine += m_partInstances.Count;
                sLine += ") ----";
                COLogger.Instance.Log(sLine);

                if (m_partInstances == null)
                    return 0;

                Dictionary<string, EPPartInstanceProxy>.Enumerator piEnum = m_partInstances.GetEnumerator();
                while (piEnum.MoveNext())
                {
                    EPPartInstanceProxy pi = piEnum.Current.Value;
                    if (pi != null)
                    {
                        pi.dump(false);
                    }
                }
                return m_partInstances.Count;
            }
            else
            {
                if (m_partInstancesToLoad == null)
                    sLine += "none";
                else
                    sLine += m_partInstancesToLoad.Count;
                sLine += ") ----";
                COLogger.Instance.Log(sLine);

                Queue<string>.Enumerator piIdEnum = m_partInstancesToLoad.GetEnumerator();
                while (piIdEnum.MoveNext())
                {
                    string piId = piIdEnum.Current;
                    if (piId != "")
                    {
                        sLine = piId + " (?)";
                        COLogger.Instance.Log(sLine);
                    }
                }
                return m_partInstancesToLoad.Count;
            }
        }

        private class PIPCacheInstance
        {
            //Explicit static constructor to tell C# compiler not to mark type as beforefieldinit
            static PIPCacheInstance()
            { }

            /// <summary>
            /// Created on the first access to Instance.
            /// </summary>
            internal static readonly EPPartInstanceProxyCache m_instance = new EPPartInstanceProxyCache();
        }
    }
}
