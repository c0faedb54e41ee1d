using System.Collections.Generic;
using com.quavanex.catjsystem.catjsymonitor;
using Xunit;

namespace CATJSyMonitor.Tests
{
    public class MonitorTests
    {
        private class Listener : CATIMonitorListener
        {
            public readonly List<string> Lines = new List<string>();
            public void writeToClient(string message) { lock (Lines) Lines.Add(message); }
        }

        [Fact]
        public void ActivatedTraceReachesTheListener()
        {
            var listener = new Listener();
            CATMonitorManager.activateTrace("Tests.Monitor", true);
            CATMonitorManager.addExternalListener(listener);
            CATIMonitor mon = CATMonitorManager.get("Tests.Monitor");
            Assert.True(mon.isTracing(1));
            mon.traceText("hello");
            Assert.Contains("TRC Tests.Monitor hello \r\n", listener.Lines);
            CATMonitorManager.removeExternalListener(listener);
        }
    }
}
