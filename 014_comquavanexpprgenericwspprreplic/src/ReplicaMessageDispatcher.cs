/*
 * Routes replica events from a listened object to its listeners, holding both sides through weak
 * references so registration alone keeps neither alive. A static chained hash table keyed by
 * identity hash maps each listened object to a slot whose list holds weak listener references.
 * addListener, removeListener and notifyEvent work on it under the synchro lock. The single static
 * instance allocates the tables and starts a daemon thread that calls cleanup every second.
 * cleanup empties slots whose object was collected and rebuilds the tables once most are dead.
 */
using System;
using System.Collections;
using com.ms.vjsharp.lang;

namespace com.quavanex.pprgenericws.pprreplica
{
    /// <summary>
    /// Dispatches replica events to listeners registered on listened objects.
    /// Both listened objects and listeners are held through weak references.
    /// </summary>
    public class ReplicaMessageDispatcher
    {
        private static com.quavanex.catjsystem.catjsymonitor.CATIMonitor mon = com.quavanex.catjsystem.catjsymonitor.CATMonitorInitializer.getMonitor(typeof(ReplicaMessageDispatcher));

        /// <summary>
        /// Creating this instance during static initialization allocates the tables and starts the
        /// cleaner thread. The table fields below have no initializers, so they keep the values the
        /// constructor sets.
        /// </summary>
        private static ReplicaMessageDispatcher dispatcher = new ReplicaMessageDispatcher();

        /// <summary>
        /// Hash bucket heads, indexes in the object tables (-1 when empty).
        /// </summary>
        private static int[] hash2obj;

        /// <summary>
        /// Next index in the same hash bucket (-1 at the end of a chain).
        /// </summary>
        private static int[] nextInBucket;

        /// <summary>
        /// Parallel to listeners and nextInBucket: slot i of each array describes the same listened
        /// object, and only the first countObject slots are in use.
        /// </summary>
        private static System.WeakReference[] listenedObjects;

        /// <summary>
        /// Listener list for each slot; each entry is a WeakReference to an IReplicaListener.
        /// </summary>
        private static System.Collections.ArrayList[] listeners;

        /// <summary>
        /// Number of slots used so far; dead slots stay counted until cleanup rebuilds the tables.
        /// </summary>
        private static int countObject;

        /// <summary>
        /// Held by addListener, removeListener, notifyEvent and cleanup around all table work.
        /// getReference and putReference take no lock themselves, and every call to them in this
        /// class happens under it.
        /// </summary>
        private static System.Object synchro = new System.Object();

        private ReplicaMessageDispatcher()
        {
            // 101 buckets against 100 initial slots; the bucket count never changes, and only the
            // slot arrays grow.
            hash2obj = new int[101];
            for (int i = 0; i < hash2obj.Length; i++)
                hash2obj[i] = -1;

            nextInBucket = new int[100];
            for (int i = 0; i < nextInBucket.Length; i++)
                nextInBucket[i] = -1;

            listenedObjects = new System.WeakReference[100];
            listeners = new System.Collections.ArrayList[100];
            countObject = 0;

            MessageCleaner cleaner = new MessageCleaner(this);
            java.lang.Thread thread = new java.lang.Thread(cleaner);
            thread.setName("cleaner");
            // As a daemon, the cleaner thread does not keep the process alive.
            thread.setDaemon(true);
            thread.start();
        }

        [com.ms.vjsharp.cor.JavaFlags(12)]
        public static void addListener(IReplicaListener listener, System.Object listened)
        {
            lock (synchro)
            {
                System.Collections.ArrayList list = getReference(listened);
                if (list == null)
                    list = putReference(listened);
                // There is no duplicate check: adding the same listener twice gives two entries
                // and two calls per event.
                list.Add(new System.WeakReference(listener));
            }
        }

        [com.ms.vjsharp.cor.JavaFlags(12)]
        public static void removeListener(IReplicaListener listener, System.Object listened)
        {
            lock (synchro)
            {
                System.Collections.ArrayList list = getReference(listened);
                if (list == null)
                    return;
                // Walking backwards lets RemoveAt drop every entry for this listener without
                // skipping the one that shifts down.
                for (int i = list.Count - 1; i >= 0; i--)
                {
                    System.WeakReference reference = (System.WeakReference)list[i];
                    if (reference.Target == listener)
                        list.RemoveAt(i);
                }
            }
        }

        [com.ms.vjsharp.cor.JavaFlags(12)]
        public static void notifyEvent(System.Object listened, int what, int more)
        {
            lock (synchro)
            {
                System.Collections.ArrayList list = getReference(listened);
                if (list == null)
                    return;
                // Listeners run in reverse order of registration while synchro is held. Entries
                // whose listener was collected are skipped but left in the list.
                for (int i = list.Count - 1; i >= 0; i--)
                {
                    System.WeakReference reference = (System.WeakReference)list[i];
                    IReplicaListener listener = (IReplicaListener)reference.Target;
                    if (listener != null)
                        listener.fireEvent(listened, what, more);
                }
            }
        }

        /// <summary>
        /// Drops the entries whose listened object has been collected and
        /// shrinks the tables when less than half of them are still alive.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(12)]
        public static void cleanup()
        {
            if (mon.isTracing(5))
                mon.traceText("ReplicaMessageDispatcher::cleanup");

            lock (synchro)
            {
                int alive = 0;
                // First pass: slots whose object was collected are nulled but stay in their hash
                // chains, and getReference skips them.
                for (int i = 0; i < countObject; i++)
                {
                    if (listenedObjects[i] == null)
                        continue;
                    System.Object listened = listenedObjects[i].Target;
                    if (listened == null)
                    {
                        listenedObjects[i] = null;
                        listeners[i] = null;
                    }
                    else
                        alive++;
                }

                // Rebuilds only when more than 100 slots are used and fewer than half are alive.
                // Example: 200 slots with 30 alive give a new size of max(100, 60) = 100, and the
                // 30 live objects are reinserted in their old order.
                if (countObject > 100 && alive < countObject / 2)
                {
                    int newSize = java.lang.Math.max(100, alive * 2);
                    System.WeakReference[] oldObjects = listenedObjects;
                    System.Collections.ArrayList[] oldListeners = listeners;
                    int oldCount = countObject;

                    hash2obj = new int[101];
                    for (int i = 0; i < hash2obj.Length; i++)
                        hash2obj[i] = -1;

                    nextInBucket = new int[newSize];
                    for (int i = 0; i < nextInBucket.Length; i++)
                        nextInBucket[i] = -1;

                    listenedObjects = new System.WeakReference[newSize];
                    listeners = new System.Collections.ArrayList[newSize];
                    countObject = 0;

                    for (int i = 0; i < oldCount; i++)
                    {
                        if (oldObjects[i] != null)
                        {
                            System.Object listened = oldObjects[i].Target;
                            if (listened != null)
                            {
                                // putReference makes a fresh empty list for the new slot. It is
                                // then replaced by the object's existing listener list, so
                                // registrations survive the rebuild.
                                putReference(listened);
                                listeners[countObject - 1] = oldListeners[i];
                            }
                        }
                    }

                    if (mon.isTracing(5))
                        mon.traceText("ReplicaMessageDispatcher new size " + countObject + " old " + oldCount);
                }
            }
        }

        public static System.Collections.ArrayList getReference(System.Object obj)
        {
            // Masking with int.MaxValue clears the sign bit, so the bucket index stays in 0..100.
            // An identity hash of -5 becomes 2147483643, which lands in bucket 29.
            int slot = (int.MaxValue & java.lang.System.identityHashCode(obj)) % hash2obj.Length;
            // Follows the chain from the bucket head, passing over null or collected slots; null
            // means no entry.
            for (int i = hash2obj[slot]; i >= 0; i = nextInBucket[i])
            {
                if (listenedObjects[i] != null && listenedObjects[i].Target == obj)
                    return listeners[i];
            }
            return null;
        }

        public static System.Collections.ArrayList putReference(System.Object obj)
        {
            // When full, the three slot arrays double together, so index i still describes the
            // same object in each; new chain links start at -1.
            if (countObject == listenedObjects.Length)
            {
                System.WeakReference[] oldObjects = listenedObjects;
                listenedObjects = new System.WeakReference[countObject * 2];
                System.Array.Copy(oldObjects, listenedObjects, countObject);

                System.Collections.ArrayList[] oldListeners = listeners;
                listeners = new System.Collections.ArrayList[countObject * 2];
                System.Array.Copy(oldListeners, listeners, countObject);

                int[] oldNextInBucket = nextInBucket;
                nextInBucket = new int[countObject * 2];
                System.Array.Copy(oldNextInBucket, nextInBucket, countObject);
                for (int i = countObject; i < countObject * 2; i++)
                    nextInBucket[i] = -1;
            }

            listenedObjects[countObject] = new System.WeakReference(obj);
            listeners[countObject] = new System.Collections.ArrayList(2);
            int slot = (int.MaxValue & java.lang.System.identityHashCode(obj)) % hash2obj.Length;
            // The new slot becomes the bucket head and links to the previous head. No existing
            // entry is checked, so callers look up first, as addListener does.
            nextInBucket[countObject] = hash2obj[slot];
            hash2obj[slot] = countObject;
            countObject++;
            return listeners[countObject - 1];
        }

        /// <summary>
        /// Periodically cleans up the dispatcher tables.
        /// </summary>
        public class MessageCleaner : java.lang.Runnable
        {
            private ReplicaMessageDispatcher owner;

            public MessageCleaner(ReplicaMessageDispatcher owner)
            {
                this.owner = owner;
            }

            public virtual void run()
            {
                try
                {
                    while (true)
                    {
                        java.lang.Thread.sleep(1000L);
                        ReplicaMessageDispatcher.cleanup();
                    }
                }
                catch (System.Exception e)
                {
                    // Any exception ends the loop for good: the stack trace is printed and cleanup
                    // is no longer called.
                    java.lang.Throwable t = ThrowableWrapper.wrapThrowable(e);
                    t.printStackTrace();
                }
            }
        }
    }
}
