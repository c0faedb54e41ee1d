/*
 * Exercises the monitor from outside. A trace switched on by name reaches an external listener as
 * one formatted line, the object streamer dumps a rectangular array one cell at a time, and a
 * checkpoint snippet answers a command whose argument is unquoted.
 */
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
            /// <summary>
            /// The lock guards the list in case messages are written from another thread.
            /// </summary>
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
            // The expected line is the TRC tag, the monitor name, the text, a trailing space and
            // CRLF.
            Assert.Contains("TRC Tests.Monitor hello \r\n", listener.Lines);
            CATMonitorManager.removeExternalListener(listener);
        }

        private class Holder
        {
            public int[,] Grid = { { 1, 2 }, { 3, 4 } };
            public string Echo(string text) { return text; }
        }

        [Fact]
        public void RectangularArrayIsStreamedCellByCell()
        {
            var streamer = new CATMonitorObjectStreamer(new Holder());
            streamer.stream("");
            streamer.stream(0);
            // Only the third call's result is decoded, as Base64 of UTF-8 text; the 2×2 Grid
            // should yield four newline-separated parts.
            string dump = System.Text.Encoding.UTF8.GetString(System.Convert.FromBase64String(streamer.stream(1)));
            Assert.Equal(4, dump.Split('\n').Length);
            Assert.Contains(",System.Int32[1,0],t", dump);
        }

        [Fact]
        public void UnquotedArgumentOfACheckpointCommandIsAnswered()
        {
            var listener = new Listener();
            var snippet = new CATMonitorSnippet(new CATMonitorObjectStreamer(new Holder()), "cp");
            snippet.execute("Echo text", listener);
            Assert.Single(listener.Lines);
        }
    }
}
