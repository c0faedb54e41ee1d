/*
 * Checks Solver's convex hull on points in a line and its segment-against-polygon test on a
 * segment that grazes a corner.
 */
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

            // The points become "X,Y" strings sorted ordinally, so the expected order follows the
            // first character: '0' before '2' before '8'.
            Assert.Equal(new[] { "0,-10", "20,6", "8,6" }, hull.Select(p => p.X + "," + p.Y).OrderBy(s => s, System.StringComparer.Ordinal));
        }

        [Fact]
        public void SegmentThatTouchesOnlyACornerDoesNotIntersect()
        {
            // The segment passes the corner (2.3,2.5) of the rectangle 2.3..3.1 x 2.5..2.8 from outside.
            var hull = Solver.calculateConvexHull(new[] { new Vector2D(2.3, 2.5), new Vector2D(3.1, 2.5), new Vector2D(3.1, 2.8), new Vector2D(2.3, 2.8) });

            // The segment falls 0.75 per unit of x, so at x = 2.3 it is at 3.1 - 0.75 * 0.8 = 2.5,
            // exactly the corner; both endpoint orders are checked so the result cannot depend on
            // direction.
            Assert.False(Solver.intersectsPolygon(new Line2D(new Vector2D(1.5, 3.1), new Vector2D(3.9, 1.3)), hull));
            Assert.False(Solver.intersectsPolygon(new Line2D(new Vector2D(3.9, 1.3), new Vector2D(1.5, 3.1)), hull));
        }
    }
}
