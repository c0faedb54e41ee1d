/*
 * Builds a square obstacle as a ring of corner nodes weighted by their distances, asks a
 * RouteCalculator for the shortest path across it, and checks that the route bends around the body
 * rather than cutting through it.
 */
using System.Collections.Generic;
using GeometryLibrary;
using Graph;
using Router;
using Xunit;

namespace GeometryLibrary.Tests
{
    public class RouteCalculatorTests
    {
        [Fact]
        public void ShortestPathGoesAroundTheObstacle()
        {
            // A square body 2..8 x 2..8, its corners joined in a ring as CD_Product builds it.
            var corners = new[] { new Vector2D(2, 2), new Vector2D(8, 2), new Vector2D(8, 8), new Vector2D(2, 8) };
            var obstacle = new UndirectedGraph<Vector2D>();
            foreach (var c in corners) obstacle.AddNode(c);
            for (int i = 0; i < 4; i++)
                obstacle.ConnectNodes(corners[i], corners[(i + 1) % 4], Solver.calculateDistance(corners[i], corners[(i + 1) % 4]));

            var calculator = new RouteCalculator(new Vector2D(0, 4));
            calculator.Obstacle = obstacle;
            // From (0,4) to (10,4) the bottom detour costs 2.83 + 6 + 2.83 = 11.66, while the top
            // corners (2,8) and (8,8) give 4.47 + 6 + 4.47 = 14.94, so the bottom route is the one
            // expected.
            IList<Vector2D> route = calculator.getShortestPathTo(new Vector2D(10, 4));

            Assert.NotNull(route);
            Assert.Equal(new Vector2D(0, 4), route[0]);
            Assert.Equal(new Vector2D(10, 4), route[route.Count - 1]);
            // Around the bottom side: (0,4) (2,2) (8,2) (10,4), not straight through the body.
            Assert.Equal(4, route.Count);
            Assert.Equal(new Vector2D(2, 2), route[1]);
            Assert.Equal(new Vector2D(8, 2), route[2]);
        }
    }
}
