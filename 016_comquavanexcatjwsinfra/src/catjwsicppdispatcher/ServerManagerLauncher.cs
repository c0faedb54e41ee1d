/*
 * Starts a server manager in one of two ways. When the CATJWS_SIMULATION_SERVER system property is
 * "true" in any case, it creates an in-process simulator; otherwise it runs an external GW0SRVMG
 * process with the given HTTP port. The process handle and simulator are static, so all launchers
 * share them and stop acts on whatever the latest start created.
 */
namespace com.quavanex.catjwsinfra.catjwsicppdispatcher {
    using System;
    using com.quavanex.catjsystem.catjsymonitor;

    public class ServerManagerLauncher {
        private static java.lang.Process _serverProcess;
        private static ServerManagerSimulator _simulator;
        private static CATIMonitor _monitor = global::com.quavanex.catjsystem.catjsymonitor.CATMonitorMgr.Get("ServerManagerLauncher.WS");

        public virtual void start(int port) {
            if (String.Equals("true", java.lang.System.getProperty("CATJWS_SIMULATION_SERVER"), StringComparison.OrdinalIgnoreCase)) {
                _simulator = new ServerManagerSimulator(port);
            }
            else {
                string command = "GW0SRVMG -httpPort " + port + " " +
                                 "-env" + " " + "ServerManager.txt";
                java.lang.System.@out.println("Launching command: " + command);
                _serverProcess = java.lang.Runtime.getRuntime().exec(command);

                // The watcher thread echoes the process output prefixed with "SRV: >>> " until
                // that output ends. start then waits five seconds before returning, and an
                // interrupted wait is only traced.
                java.lang.Thread serverWatch = new java.lang.Thread(new ServerManagerLauncher.ServerTrace(this));
                serverWatch.start();
                try {
                    java.lang.Thread.sleep(5 * 1000);
                }
                catch (java.lang.InterruptedException ex) {
                    if (_monitor.isTracing(CATIMonitor_Fields.M_kGeneralTrace)) {
                        _monitor.traceException("Error caught after starting the Server Manager process", ex);
                    }
                }
            }
        }

        /// <summary>
        /// The null checks let stop handle whichever mode was started, or neither.
        /// </summary>
        public virtual void stop() {
            if (_serverProcess != null) {
                _serverProcess.destroy();
            }
            if (_simulator != null) {
                _simulator.terminate();
            }
        }

        public ServerManagerLauncher() {
        }

        public class ServerTrace : java.lang.Runnable {
            public virtual void run() {
                java.lang.System.@out.println("Begin server trace");
                try {
                    // Reads the static _serverProcess rather than _launcher, so it follows the
                    // process set by the latest start.
                    java.io.BufferedReader br = new java.io.BufferedReader(new java.io.InputStreamReader(ServerManagerLauncher._serverProcess.getInputStream()));
                    for (string line; (line = br.readLine()) != null; ) {
                        java.lang.System.@out.println("SRV: >>> " + line);
                        java.lang.System.@out.flush();
                    }
                }
                catch (java.io.IOException ex) {
                    ex.printStackTrace();
                }

                java.lang.System.@out.println("End server trace");
            }

            public ServerTrace(ServerManagerLauncher launcher) {
                this._launcher = launcher;
            }

            private ServerManagerLauncher _launcher;
        }
    }
}
