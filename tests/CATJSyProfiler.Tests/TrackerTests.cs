/*
 * Tests the call tracker's round trip through a byte stream. Calls to Target.echo go through the
 * static trackCall into the tracker started just before; the tracker is then saved with a title
 * and loaded back, and its per-class statistics, mode and call counts are compared.
 */
using com.quavanex.catjsystem.catjsyprofiler;
using Xunit;

namespace CATJSyProfiler.Tests
{
    public class TrackerTests
    {
        public class Target
        {
            /// <summary>
            /// Each call sleeps 20 ms so the recorded times have a known floor.
            /// </summary>
            public string echo(string s) { System.Threading.Thread.Sleep(20); return s; }
        }

        [Fact]
        public void SavedClassStatisticsLoadBack()
        {
            CATCallTracker tracker = CATCallTracker.newTracker(null, CATCallTracker.STATS_TRACKING);
            tracker.start();
            var types = new[] { java.lang.Class.FromType(typeof(string)) };
            // trackCall runs the named method with the given parameter types and arguments and
            // hands back its result, here "a".
            Assert.Equal("a", CATCallTracker.trackCall(null, this, "test", new Target(), "echo", types, new object[] { "a" }));
            CATCallTracker.trackCall(null, this, "test", new Target(), "echo", types, new object[] { "b" });
            var output = new java.io.ByteArrayOutputStream();
            tracker.save(output, "run 1");

            CATCallTracker loaded = CATCallTracker.load(new java.io.ByteArrayInputStream(output.toByteArray()));
            var stats = loaded.getClassesStats();
            Assert.True(stats.hasMoreElements());
            var stat = (CATClassStat)stats.nextElement();
            Assert.Equal(java.lang.Class.FromType(typeof(Target)).getName(), stat.getClassName());
            Assert.Equal(2, stat.getCallsCount());
            // Two calls of at least 20 ms each give at least 40 ms; exclusive time reaches 40 as
            // well, since echo calls nothing tracked.
            Assert.True(stat.getInclusiveTime() >= 40 && stat.getExclusiveTime() >= 40, stat.getInclusiveTime() + "/" + stat.getExclusiveTime());
        }

        [Fact]
        public void CallsTrackingResultsLoadAndSaveAgain()
        {
            // Both modes are asked for at once by OR-ing their flags.
            CATCallTracker tracker = CATCallTracker.newTracker(null, CATCallTracker.CALLS_TRACKING | CATCallTracker.STATS_TRACKING);
            tracker.start();
            CATCallTracker.trackCall(null, this, "test", new Target(), "echo", new[] { java.lang.Class.FromType(typeof(string)) }, new object[] { "a" });
            var output = new java.io.ByteArrayOutputStream();
            tracker.save(output, "run 1");

            CATCallTracker loaded = CATCallTracker.load(new java.io.ByteArrayInputStream(output.toByteArray()));
            var again = new java.io.ByteArrayOutputStream();
            // Saving what was loaded and loading it again checks that a loaded tracker keeps
            // enough to be saved, mode and counts included.
            loaded.save(again, "run 1 again");
            CATCallTracker reloaded = CATCallTracker.load(new java.io.ByteArrayInputStream(again.toByteArray()));
            Assert.Equal(CATCallTracker.CALLS_TRACKING | CATCallTracker.STATS_TRACKING, reloaded.getMode());
            Assert.Equal(1, ((CATClassStat)reloaded.getClassesStats().nextElement()).getCallsCount());
        }
    }
}
