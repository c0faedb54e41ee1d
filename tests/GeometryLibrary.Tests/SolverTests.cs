using System.Linq;
using GeometryLibrary;
using Xunit;

namespace GeometryLibrary.Tests
{
    public class SolverTests
    {
        [Fact]
        public void ConvexHullKeepsOnlyTheFarthestOfPointsInALineFromThePivot()
        {
            // (20,6) is the pivot; (17,6) (14,6) (11,6) lie between it and (8,6).
            var points = new[] { new Vector2D(20, 6), new Vector2D(11, 6), new Vector2D(14, 6), new Vector2D(17, 6), new Vector2D(0, -10), new Vector2D(8, 6) };

            var hull = Solver.calculateConvexHull(points);

            Assert.Equal(new[] { "0,-10", "20,6", "8,6" }, hull.Select(p => p.X + "," + p.Y).OrderBy(s => s, System.StringComparer.Ordinal));
        }
    }
}
