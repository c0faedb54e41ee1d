/*
 * Keeps one registry for the whole process of named CATMonitor objects and the remote listeners
 * that watch them. The static methods forward to a single instance, whose constructor also starts
 * a CATMonitorSocketManager, so the first use of the class opens the monitoring socket. Text
 * commands arrive through executeCommand, which picks a handler from the four-character marker at
 * the front and passes on the rest of the string; the handlers answer by calling writeToClient on
 * the listener. Subscribers map each listener to a name filter, checked both when the filter is
 * set and when a monitor is first created. Checkpoints are CATMonitorSnippet objects kept under
 * decimal numbers, which later commands use to queue work for the waiting thread or to wake it.
 */
using System;
using System.Runtime.CompilerServices;
using com.ms.vjsharp.cor;
using com.ms.vjsharp.lang;
using java.util;

namespace com.quavanex.catjsystem.catjsymonitor
{
    [JavaInterfaces("1;com/quavanex/v5jsystem/v5jsymonitor/CATIMonitorConstants;")]
    public partial class CATMonitorManager : CATIMonitorConstants
    {
        /// <summary>
        /// The single instance; its initializer runs the private constructor, which opens the
        /// socket as a side effect.
        /// </summary>
        private static CATMonitorManager mngr = new CATMonitorManager();
        /// <summary>
        /// Trace name to CATMonitor. getMonitor fills it on first lookup, and nothing in this class
        /// removes entries.
        /// </summary>
        private Hashtable monitors;
        /// <summary>
        /// Listener to filter string, set by an SBC command. A listener added only through
        /// addListener has no entry here.
        /// </summary>
        private Hashtable subscribers;
        /// <summary>
        /// Last checkpoint number handed out; registerCKPT increments it before use, so the first
        /// checkpoint is numbered 1.
        /// </summary>
        private int ckptNumber;
        /// <summary>
        /// Decimal checkpoint number to CATMonitorSnippet; the keys match the numbers clients send
        /// in WKP, EXE and GTO commands.
        /// </summary>
        private Hashtable checkPoints;
        /// <summary>
        /// Bit mask of TRACE* flags that setTraceFormat pushes to every monitor and getTraceFormat
        /// reports.
        /// </summary>
        private int currentTraceFormat;
        /// <summary>
        /// First listener registered through addListener; it stays until that same listener ends.
        /// </summary>
        private CATIMonitorListener debugListener;

        public static void activateTrace(String iName, bool iFlag)
        {
            // Uses trace level 1.
            activateTrace(iName, 1, iFlag);
        }
        public static void activateTrace(String iName, int iLevel, bool iFlag)
        {
            // get creates a monitor that does not exist yet, so activating an unknown name
            // registers a new monitor and attaches the subscribers whose filters match it.
            CATIMonitor monitor = get(iName);
            if (monitor != null && monitor is CATMonitor)
            {
                CATMonitor m = (CATMonitor)monitor;
                m.bTrace = iFlag;
                m.traceLevel = iLevel;
                // Sets the format to the method name only (4), replacing any mask set by
                // setTraceFormat.
                m.traceFormat = CATIMonitorConstants_Fields.TRACENAME;
            }
        }
        public static String[] getTraces()
        {
            lock (mngr.monitors)
            {
                // The array is sized from the current count and filled while the same table is
                // locked, so the count and the enumeration agree.
                String[] traces = new String[mngr.monitors.size()];
                Enumeration enm = mngr.monitors.keys();
                for (int i = 0; i < traces.Length; i++)
                    traces[i] = enm.nextElement().ToString();
                return traces;
            }
        }
        public static void addExternalListener(CATIMonitorListener iListener)
        {
            // Goes through the SBC command path with filter "*", which attaches the listener to
            // every existing monitor and, through getMonitor, to every monitor created later. A
            // second call replaces that listener's filter with "*" again.
            executeCommand(iListener, "" + CATIMonitorConstants_Fields.SUBSCRIBEMARKER + "" + "*");
        }
        /** @deprecated replaced by add/removeExternalListener (renamed methods) */
        [JavaFlags(0x0C)] public static void addExternalListenerIfNoListener(CATIMonitorListener iListener)
        {
            // Subscribes only while no listener has set a filter yet.
            if (mngr.subscribers.isEmpty())
                executeCommand(iListener, "" + CATIMonitorConstants_Fields.SUBSCRIBEMARKER + "" + "*");
        }
        public static void removeExternalListener(CATIMonitorListener iListener)
        {
            removeListener(iListener);
        }

        /** @deprecated replaced by add/removeExternalListener (renamed methods) */
        [JavaFlags(0x0C)] public static void removeListener(CATIMonitorListener listener)
        {
            mngr.notifyEndOfListener(listener);
        }

        /** @deprecated replaced by add/removeExternalListener (renamed methods) */
        [JavaFlags(0x0C)] public static void addListener(CATIMonitorListener listener)
        {
            mngr.notifyBeginOfListener(listener);
        }

        /// <summary>
        /// Detaches the listener from every monitor and drops its filter, so monitors created later
        /// do not pick it up. It also frees the debug slot if this listener held it.
        /// </summary>
        [MethodImpl(MethodImplOptions.Synchronized)]
        private void notifyEndOfListener(CATIMonitorListener listener)
        {
            Enumeration enm = monitors.keys();
            while (enm.hasMoreElements())
            {
                String trace = (String)enm.nextElement();
                CATMonitor m = (CATMonitor)monitors.get(trace);
                m.removeListener(listener);
            }
            this.subscribers.remove(listener);
            if (listener == debugListener)
                debugListener = null;
        }

        [MethodImpl(MethodImplOptions.Synchronized)]
        private void notifyBeginOfListener(CATIMonitorListener listener)
        {
            // First come, first kept: later listeners do not take the slot until the holder ends.
            if (debugListener == null)
                debugListener = listener;
        }

        /** @deprecated */
        [JavaFlags(0x0C)]
        public static CATIMonitorListener getDebugListener()
        {
            return mngr.getDebugClient();
        }

        private CATIMonitorListener getDebugClient()
        {
            return debugListener;
        }

        /** @deprecated replaced by add/removeExternalListener (renamed methods) */
        [JavaFlags(0x0C)] public static void writeMessage(CATIMonitorListener listener, String message)
        {
            listener.writeToClient(message);
        }

        /** @deprecated replaced by add/removeExternalListener (renamed methods) */
        [JavaFlags(0x0C)] public static void executeCommand(CATIMonitorListener listener, String cmd)
        {
            // Each marker is three letters and a space, so Substring(marker.Length) leaves only
            // the arguments, e.g. "SFM 5" passes "5". A command whose prefix matches none of these
            // markers, including STA, CKP, RES and TRC, does nothing and gets no reply.
            if (cmd.StartsWith(CATIMonitorConstants_Fields.SETMARKER))
                mngr.modifyMonitors(cmd.Substring(CATIMonitorConstants_Fields.SETMARKER.Length), listener);
            else if (cmd.StartsWith(CATIMonitorConstants_Fields.GETMONITORSMARKER))
                mngr.sendMonitorInfos(listener);
            else if (cmd.StartsWith(CATIMonitorConstants_Fields.WAKEUPMARKER))
                mngr.wakeUpThread(cmd.Substring(CATIMonitorConstants_Fields.WAKEUPMARKER.Length), listener);
            else if (cmd.StartsWith(CATIMonitorConstants_Fields.EXECUTEMARKER))
                mngr.executeThread(cmd.Substring(CATIMonitorConstants_Fields.EXECUTEMARKER.Length), listener);
            else if (cmd.StartsWith(CATIMonitorConstants_Fields.GETFORMATMARKER))
                mngr.getTraceFormat(cmd.Substring(CATIMonitorConstants_Fields.GETFORMATMARKER.Length), listener);
            else if (cmd.StartsWith(CATIMonitorConstants_Fields.SETFORMATMARKER))
                mngr.setTraceFormat(cmd.Substring(CATIMonitorConstants_Fields.SETFORMATMARKER.Length), listener);
            else if (cmd.StartsWith(CATIMonitorConstants_Fields.SUBSCRIBEMARKER))
                mngr.registerListener(cmd.Substring(CATIMonitorConstants_Fields.SUBSCRIBEMARKER.Length), listener);
            else if (cmd.StartsWith(CATIMonitorConstants_Fields.GETOBJECTMARKER))
                mngr.getSubObject(cmd.Substring(CATIMonitorConstants_Fields.GETOBJECTMARKER.Length), listener);
            else if (cmd.StartsWith(CATIMonitorConstants_Fields.GETCOUNTERSMARKER))
                mngr.getCounters(cmd.Substring(CATIMonitorConstants_Fields.GETCOUNTERSMARKER.Length), listener);
        }

        /** @deprecated */
        [JavaFlags(0x0C)]
        public static Enumeration getListeners()
        {
            return mngr.subscribers.keys();
        }

        public static CATIMonitor get(String name)
        {
            return mngr.getMonitor(name);
        }

        private CATMonitorManager()
        {
            monitors = new Hashtable();
            subscribers = new Hashtable();
            ckptNumber = 0;
            checkPoints = new Hashtable();
            // 1 + 2 + 8 = 11: date, caller thread and caller method name.
            currentTraceFormat = CATIMonitorConstants_Fields.TRACEDATE + CATIMonitorConstants_Fields.TRACETHREAD + CATIMonitorConstants_Fields.TRACECALLER;
            CATMonitorSocketManager socketMngr = new CATMonitorSocketManager();
            // Tries ports 7300 to 7309. A failure is only printed, and the manager still works
            // without a socket.
            socketMngr.open(7300);
        }

        /**
         * Returns a CATMonitor associated to a given key and subscribed listeners
         * depending the subscribers filter.
         **/
        private CATIMonitor getMonitor(String name)
        {
            // On a miss a new monitor is created, stored, and given every subscriber whose filter
            // matches the name.
            CATMonitor result = (CATMonitor)monitors.get(name);
            if (result == null)
            {
                result = new CATMonitor(name);
                monitors.put(name, result);
                Enumeration enm = subscribers.keys();
                while (enm.hasMoreElements())
                {
                    CATIMonitorListener listener = (CATIMonitorListener)enm.nextElement();
                    // The filter string stored by registerListener for this listener.
                    String filter = Convert.ToString(subscribers.get(listener));
                    if (matchFilter(name, filter))
                        result.addListener(listener);
                }
            }
            return result;
        }

        /**
         * Returns true if the passed traceName matches the passed filter.
         **/
        private bool matchFilter(String traceName, String filter)
        {
            // Without a star the filter must equal the name exactly.
            if (filter.IndexOf('*') == -1)
                return traceName.Equals(filter);
            if (filter.Equals("*"))
                return true;

            // Recognized filter variations:
            // "CATIA.*" or "*" = matches any name
            // "CATIA.*.NEW" = begin and end
            // "*.Product" = within
            // "CATIA.Product*" = begin (before)
            // "*Product.NEW" = end (after)

            // parse filter
            bool matchAtBegin = filter.StartsWith("*");
            // Splits the filter on '*'; StringTokenizer yields no empty tokens, so "CATIA.*.NEW"
            // gives "CATIA." and ".NEW". For "CATIA.Product.NEW", "CATIA." is found at 0
            // (endOfMatch 6) and ".NEW" at 13 (endOfMatch 17, the name length), so it matches.
            StringTokenizer st = new StringTokenizer(filter, "*");
            int endOfMatch = 0; // index of the end of last successfully matched token
            while (st.hasMoreTokens())
            {
                String keyToken = st.nextToken();
                int idx = traceName.IndexOf(keyToken, endOfMatch);
                if (idx == -1)
                    return false;
                // Only the first token is tied to position 0, and only when the filter does not
                // begin with a star. Later tokens may sit anywhere after endOfMatch, which keeps
                // the tokens in order.
                if (!matchAtBegin && idx != 0)
                    return false; // ex: filter "Product*", name "CatProduct" : "Product" 
                matchAtBegin = true;
                endOfMatch = idx + keyToken.Length;
                // request matching from the end of the last matched pattern
            }
            // Without a trailing star the last token must reach the end of the name. "*.Product"
            // matches "CATIA.Product" (".Product" at 5, endOfMatch 13 = length) but not
            // "CATIA.Product.NEW" (13 is not 17).
            bool endsWithStar = filter.EndsWith("*");
            if (!endsWithStar && endOfMatch != traceName.Length)
                return false;
            return true;
        }
        private void sendMonitorInfos(CATIMonitorListener listener)
        {
            java.lang.StringBuffer msg = new java.lang.StringBuffer();
            // Reply is "STA " followed, for each monitor, by its name, trace flag, level, counting
            // flag and debugging flag, each followed by a space.
            msg.append(CATIMonitorConstants_Fields.STATEMARKER);
            Enumeration enm = monitors.keys();
            while (enm.hasMoreElements())
            {
                String key = (String)enm.nextElement();
                CATMonitor m = (CATMonitor)monitors.get(key);
                msg.append(key);
                msg.append(' ');
                msg.append(m.bTrace);
                msg.append(' ');
                msg.append(m.traceLevel);
                msg.append(' ');
                msg.append(m.bCounting);
                msg.append(' ');
                msg.append(m.bDebugging);
                msg.append(' ');
            }
            listener.writeToClient(msg.ToString());
        }

        private void wakeUpThread(String cmd, CATIMonitorListener listener)
        {
            // cmd is a checkpoint number such as "3"; an unknown number is ignored without a
            // reply.
            Object checkPoint = checkPoints.get(cmd);
            if (checkPoint != null)
            {
                // A notify must be made while holding the object's monitor, so the lock is taken
                // first; it releases a thread waiting on that checkpoint.
                lock (checkPoint)
                {
                    ObjectImpl.notify(checkPoint);
                }
            }
        }

        [MethodImpl(MethodImplOptions.Synchronized)]
        private void executeThread(String cmd, CATIMonitorListener listener)
        {
            // cmd = [name + " "] + subcmd
            int idx = cmd.IndexOf(' ');
            String name = cmd;
            // Splits "name subcommand" at the first space, e.g. "3 foo" gives name "3" and cmd
            // "foo". With no space, name is the whole string and cmd stays the same.
            if (idx > -1)
            {
                name = cmd.Substring(0, idx);
                cmd = cmd.Substring(idx + 1);
            }

            CATMonitorSnippet thread = (CATMonitorSnippet)checkPoints.get(name);
            if (thread != null)
            {
                lock (thread)
                {
                    // Queues the command and notifies while holding the snippet's lock, so the
                    // waiting thread sees the new event once it wakes.
                    thread.addCommand(cmd, listener);
                    ObjectImpl.notify(thread);
                }
            }
        }

        [MethodImpl(MethodImplOptions.Synchronized)]
        private void getSubObject(String cmd, CATIMonitorListener listener)
        {
            // cmd = [name + " "] + subcmd
            int idx = cmd.IndexOf(' ');
            String name = cmd;
            if (idx > -1)
            {
                name = cmd.Substring(0, idx);
                cmd = cmd.Substring(idx + 1);
            }

            CATMonitorSnippet thread = (CATMonitorSnippet)checkPoints.get(name);
            // expandObject parses the rest of the command as an integer index into the
            // checkpoint's objects.
            if (thread != null)
                thread.expandObject(name, cmd, listener);
        }

        [JavaFlags(0x0C)] public static int registerCheckPoint(CATMonitorSnippet synchro)
        {
            return mngr.registerCKPT(synchro);
        }

        [MethodImpl(MethodImplOptions.Synchronized)]
        private int registerCKPT(CATMonitorSnippet synchro)
        {
            // Numbers only grow, so a number freed by unRegisterCKPT is never given out again.
            ckptNumber++;
            checkPoints.put(java.lang.Integer.toString(ckptNumber), synchro);
            return ckptNumber;
        }

        [JavaFlags(0x0C)]
        public static void unRegisterCheckPoint(int num)
        {
            mngr.unRegisterCKPT(num);
        }
        [MethodImpl(MethodImplOptions.Synchronized)]
        private void unRegisterCKPT(int num) { checkPoints.remove(java.lang.Integer.toString(num)); }

        [JavaFlags(0x0C)]
        public static void clearCheckPoints()
        {
            mngr.clearCKPTs();
        }
        [MethodImpl(MethodImplOptions.Synchronized)]
        private void clearCKPTs()
        {
            // Wakes every registered checkpoint thread but leaves all of them registered.
            Enumeration enm = checkPoints.keys();
            while (enm.hasMoreElements())
            {
                Object thrd = checkPoints.get(enm.nextElement());
                if (thrd != null)
                {
                    lock (thrd)
                    {
                        ObjectImpl.notify(thrd);
                    }
                }
            }
        }

        [MethodImpl(MethodImplOptions.Synchronized)]
        private void getTraceFormat(String cmd, CATIMonitorListener listener)
        {
            // Replies with the current mask, e.g. "GFM 11"; the argument is ignored.
            listener.writeToClient("" + CATIMonitorConstants_Fields.GETFORMATMARKER + "" + currentTraceFormat);
        }

        [MethodImpl(MethodImplOptions.Synchronized)]
        private void setTraceFormat(String cmd, CATIMonitorListener listener)
        {
            // parseInt throws on a non-numeric argument before the mask or any monitor is changed.
            this.currentTraceFormat = java.lang.Integer.parseInt(cmd);
            Enumeration enm = monitors.keys();
            while (enm.hasMoreElements())
            {
                CATMonitor m = (CATMonitor)monitors.get(enm.nextElement());
                m.traceFormat = currentTraceFormat;
            }
        }

        [MethodImpl(MethodImplOptions.Synchronized)]
        private void registerListener(String cmd, CATIMonitorListener listener)
        {
            // put replaces any earlier filter for this listener. The loop then adds or removes the
            // listener on each existing monitor so its attachments match the new filter.
            this.subscribers.put(listener, cmd);
            Enumeration enm = monitors.keys();
            while (enm.hasMoreElements())
            {
                String traceName = Convert.ToString(enm.nextElement());
                CATMonitor m = (CATMonitor)monitors.get(traceName);
                if (matchFilter(traceName, cmd))
                    m.addListener(listener);
                else
                    m.removeListener(listener);
            }
        }

        [MethodImpl(MethodImplOptions.Synchronized)]
        private void getCounters(String cmd, CATIMonitorListener listener)
        {
            // Reply is "GCN " followed by name, current, maximum, minimum and average for every
            // counter of every monitor, without the monitor names.
            String buffer = "" + CATIMonitorConstants_Fields.GETCOUNTERSMARKER + "";
            java.util.Enumeration e = monitors.keys();
            while (e.hasMoreElements())
            {
                String traceName = Convert.ToString(e.nextElement());
                Object m = monitors.get(traceName);
                java.util.Enumeration e2 = ((CATMonitor)m).counters.keys();
                while (e2.hasMoreElements())
                {
                    String counterName = Convert.ToString(e2.nextElement());
                    CATMonitorCounter counter = (CATMonitorCounter)((CATMonitor)m).counters.get(counterName);
                    // Reading all four values under the counter's lock gives them from the same
                    // state of that counter.
                    lock (counter)
                    {
                        // Spaces become underscores so the name stays a single space-separated
                        // token.
                        buffer = buffer + counterName.Replace(' ', '_');
                        buffer = buffer + " ";
                        buffer = buffer + counter.getCurrentValue();
                        buffer = buffer + " ";
                        buffer = buffer + counter.getMaximumValue();
                        buffer = buffer + " ";
                        buffer = buffer + counter.getMinimumValue();
                        buffer = buffer + " ";
                        buffer = buffer + counter.getAverageValue();
                        buffer = buffer + " ";
                    }
                }

            }

            listener.writeToClient(buffer);
        }

        /**
         * Loads the trace configuration contained in the specified file.
         *
         * @param file The name of the document containing the trace configuration.
         **/
        public static void setTraceConfigurationFile(String file)
        {
            CATMonitorDefaultTraces defaultTraces = new CATMonitorDefaultTraces();
            // Delegates the loading to CATMonitorDefaultTraces.
            defaultTraces.initTraces(file);
        }

        [JavaFlags(4227077)]
        [JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
        public virtual Object MemberwiseClone()
        {
            ObjectImpl.clone(this);
            return base.MemberwiseClone();
        }
        [JavaFlags(4227073)]
        public override string ToString() { return ObjectImpl.jloToString(this); }
    }
}
