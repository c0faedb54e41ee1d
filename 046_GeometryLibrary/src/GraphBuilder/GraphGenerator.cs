/*
 * Builds a visibility graph for routing. Each coordinate and each obstacle vertex becomes a
 * CheckPoint node, and two nodes are joined by their straight-line distance when the segment
 * between them does not pass through the convex hull of the obstacle's vertices. Obstacle edges
 * are then added with their own weights where no edge exists yet. setCoordinates and setObstacle
 * only store their inputs. getGraph rebuilds the lookup table, the hull and the graph on every
 * call, so checkpoint lookups refer to the most recent getGraph.
 */
using System;
using System.Collections.Generic;
using System.Linq;

using Graph;

namespace GraphBuilder
{
    public class GraphGenerator
    {

        /// <summary>
        /// Maps each CheckPoint to its coordinate and back. Lookups by coordinate go through
        /// Vector2D.Equals, so coordinates within its tolerance share one checkpoint.
        /// </summary>
        private TwoWayLookupTable<SSSPSolver.CheckPoint, GeometryLibrary.Vector2D> lookupTable;

        private ICollection<GeometryLibrary.Vector2D> coordinates;
        private UndirectedGraph<GeometryLibrary.Vector2D> obstacle;
        private IList<GeometryLibrary.Vector2D> obstacleHull;
        private UndirectedGraph<SSSPSolver.CheckPoint> graph;

        public GraphGenerator()
        {
            lookupTable = new TwoWayLookupTable<SSSPSolver.CheckPoint, GeometryLibrary.Vector2D>();

            obstacle = new UndirectedGraph<GeometryLibrary.Vector2D>();
            graph = new UndirectedGraph<SSSPSolver.CheckPoint>();
            obstacleHull = new List<GeometryLibrary.Vector2D>();

            coordinates = new List<GeometryLibrary.Vector2D>();
        }
    
        public void setCoordinates(ICollection<GeometryLibrary.Vector2D> newCoordinates)
        {
            // The collection is kept by reference, so later changes the caller makes to it show up
            // in the next getGraph.
            if (newCoordinates != null)
            {
                coordinates = newCoordinates;
            }
            else
            {
                coordinates = new List<GeometryLibrary.Vector2D>();
                lookupTable.Clear();
            }
        }
        public void setObstacle(UndirectedGraph<GeometryLibrary.Vector2D> newObstacle)
        {
            if (newObstacle != null)
            {
                obstacle = newObstacle;
            }
            else
            {
                obstacle = new UndirectedGraph<GeometryLibrary.Vector2D>();
                lookupTable.Clear();
            }
        }

        public UndirectedGraph<SSSPSolver.CheckPoint> getGraph()
        {
            // Clearing first makes each call create new CheckPoint instances, so checkpoints from
            // an earlier graph no longer map to coordinates.
            lookupTable.Clear();
            foreach (GeometryLibrary.Vector2D coordinate in coordinates)
            {
                // Coordinates equal under Vector2D.Equals, including obstacle vertices that repeat
                // a coordinate, get a single checkpoint.
                if (!lookupTable.Contains(coordinate))
                {
                    SSSPSolver.CheckPoint checkpoint = new SSSPSolver.CheckPoint();

                    lookupTable[checkpoint] = coordinate;
                }
            }
            foreach (GeometryLibrary.Vector2D coordinate in obstacle.GetNodes())
            {
                if (!lookupTable.Contains(coordinate))
                {
                    SSSPSolver.CheckPoint checkpoint = new SSSPSolver.CheckPoint();

                    lookupTable[checkpoint] = coordinate;
                }
            }
            // The hull must exist before createGraph, which tests every candidate edge against it.
            obstacleHull = GeometryLibrary.Solver.calculateConvexHull(obstacle.GetNodes());
            createGraph();

            return graph;
        }

        public GeometryLibrary.Vector2D getCoordinatesOfCheckpoint(SSSPSolver.CheckPoint checkpoint)
        {
            return lookupTable[checkpoint];
        }

        public SSSPSolver.CheckPoint getCheckpointForCoordinates(GeometryLibrary.Vector2D point)
        {
            return lookupTable[point];
        }

        private void createGraph()
        {
            // Used only as a capacity hint for the node dictionary.
            int totalNodeCount = lookupTable.Count + obstacle.GetNodeCount();
            graph = new UndirectedGraph<SSSPSolver.CheckPoint>(totalNodeCount);

            foreach (GeometryLibrary.Vector2D point in coordinates)
            {
                // AddNode ignores a checkpoint already present, so a coordinate listed twice
                // becomes one node.
                graph.AddNode(lookupTable[point]);
            }

            foreach (GeometryLibrary.Vector2D obstaclePoint in obstacle.GetNodes())
            {
                graph.AddNode(lookupTable[obstaclePoint]);
            }

            // Visits each ordered pair; once an edge exists, ConnectNodes refuses the reverse
            // pair. Edges change only the inner neighbour dictionaries, so the node collection is
            // not modified during this enumeration.
            foreach (SSSPSolver.CheckPoint checkpoint1 in graph.GetNodes())
            {
                foreach (SSSPSolver.CheckPoint checkpoint2 in graph.GetNodes())
                {
                    if (checkpoint1 != checkpoint2)
                    {
                        GeometryLibrary.Vector2D node1 = lookupTable[checkpoint1];
                        GeometryLibrary.Vector2D node2 = lookupTable[checkpoint2];

                        GeometryLibrary.Line2D lineBetween = new GeometryLibrary.Line2D(node1, node2);

                        // e.g. with the obstacle hull on the square (2,1),(4,1),(4,-1),(2,-1),
                        // nodes (0,0) and (10,0) stay unconnected, because the clipped range [0.2,
                        // 0.4] is longer than the tolerance.
                        if (!intersectsObstacle(lineBetween))
                        {
                            double distBetween = GeometryLibrary.Solver.calculateDistance(node1, node2);
                            graph.ConnectNodes(checkpoint1, checkpoint2, distBetween);
                        }
                    }
                }
            }

            foreach (GeometryLibrary.Vector2D first in obstacle.GetNodes())
            {
                foreach (GeometryLibrary.Vector2D second in obstacle.GetNodes())
                {
                    if (first != second)
                    {
                        SSSPSolver.CheckPoint beg = lookupTable[first];
                        SSSPSolver.CheckPoint end = lookupTable[second];

                        // Obstacle edges take effect only where the visibility pass left a pair
                        // unconnected, since ConnectNodes keeps any existing weight. A pair
                        // without an obstacle edge returns -1 and is skipped.
                        double initialWeight = obstacle.GetConnWeightBetween(first, second);
                        if (initialWeight >= 0)
                        {
                            graph.ConnectNodes(beg, end, initialWeight);
                        }
                    }
                }
            }
        }

        private bool intersectsObstacle(GeometryLibrary.Line2D line)
        {
            return GeometryLibrary.Solver.intersectsPolygon(line, obstacleHull);
        }

        /// <summary>
        /// Keeps two dictionaries in step so either side can be looked up. The getters return the
        /// type's default for null or unknown keys, and the setter ignores nulls and does not
        /// remove an earlier mapping of either key.
        /// </summary>
        private class TwoWayLookupTable<firstType, secondType>
        {
            private Dictionary<firstType, secondType> firstToSecond;
            private Dictionary<secondType, firstType> secondToFirst;

            public firstType this[secondType index]
            {
                get
                {
                    if (index != null && secondToFirst.ContainsKey(index))
                    {
                        return secondToFirst[index];
                    }
                    return default(firstType);
                }
            }
            public secondType this[firstType index]
            {
                get
                {
                    if (index != null && firstToSecond.ContainsKey(index))
                    {
                        return firstToSecond[index];
                    }
                    return default(secondType);
                }
                set
                {
                    if (index != null && value != null)
                    {
                        firstToSecond[index] = value;
                        secondToFirst[value] = index;
                    }
                }
            }
            public bool Contains(firstType elem)
            {
                return firstToSecond.ContainsKey(elem);
            }
            public bool Contains(secondType elem)
            {
                return secondToFirst.ContainsKey(elem);
            }

            /// <summary>
            /// Counts the entries on the first side only.
            /// </summary>
            public int Count
            {
                get
                {
                    return firstToSecond.Count;
                }
            }

            public TwoWayLookupTable()
            {
                firstToSecond = new Dictionary<firstType, secondType>();
                secondToFirst = new Dictionary<secondType, firstType>();
            }

            public void Clear()
            {
                firstToSecond.Clear();
                secondToFirst.Clear();
            }
        }
    }
}
