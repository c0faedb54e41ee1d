using System;
using System.Collections.Generic;
using System.Linq;

namespace SSSPSolver
{
    /// <summary>
    /// Dijkstra's shortest paths; costs and predecessors are stored on the CheckPoint objects, so
    /// one graph supports one search at a time.
    /// </summary>
    public class DijkstrasAlgorithm
    {
        private Graph.UndirectedGraph<CheckPoint> map;

        private CheckPoint startingPoint;

        private FixedLengthPriorityQueue<double, CheckPoint> borderVertices;
        private ICollection<CheckPoint> processedVertices;

        public void setGraph(Graph.UndirectedGraph<CheckPoint> g)
        {
            if (g == null)
            {
                throw new ArgumentNullException("The provided graph must not be null.");
            }

            map = g;

            // Every node starts at infinite cost; the queue is sized to the node count because
            // each node is queued at most once.
            foreach (CheckPoint node in map.GetNodes())
            {
                node.BestCostSoFar = Double.MaxValue;
                node.ClosestPredecessor = null;

            }
            int nodeCount = map.GetNodeCount();

            borderVertices = new FixedLengthPriorityQueue<double, CheckPoint>(nodeCount);
            processedVertices = new List<CheckPoint>(nodeCount);
        }

        public void setStartingPoint(CheckPoint v)
        {
            if (v == null)
            {
                throw new ArgumentNullException("The starting point must not be null");
            }
            if (map == null || !map.ContainsNode(v))
            {
                throw new ArgumentException("Cannot set starting point.");
            }

            startingPoint = v;
            // Must be called after setGraph, which would reset this cost to infinite.
            startingPoint.BestCostSoFar = 0;
        }

        /**
         * Invoke this function in order to perform SSSP
         * After the termination of this function, shortest paths may be receiving by using
         * getShortestPathTo or getShortestDistanceTo.
         */
        public void calculatePaths()
        {
            if (map == null || startingPoint == null)
            {
                throw new InvalidOperationException("Cannot start calculation without a defined map or starting point");
            }

            borderVertices.Insert(startingPoint.BestCostSoFar, startingPoint);

            while (!borderVertices.IsEmpty())
            {
                CheckPoint current = borderVertices.DeleteMin();

                foreach (CheckPoint successor in map.GetSuccessorsOf(current))
                {
                    double edgeWeightToCurrentNode = map.GetConnWeightBetween(current, successor);

                    double newCosts = current.BestCostSoFar + edgeWeightToCurrentNode;
                    // Edge weights are never negative, so a node that has been processed is never
                    // improved again.
                    if (newCosts < successor.BestCostSoFar)
                    {
                        successor.BestCostSoFar = newCosts;
                        successor.ClosestPredecessor = current;

                        if (borderVertices.Contains(successor))
                        {
                            borderVertices.DecreaseKey(newCosts, successor);
                        }
                        else if (!processedVertices.Contains(successor))
                        {
                            borderVertices.Insert(newCosts, successor);
                        }
                    }
                }
                processedVertices.Add(current);
            }
            
        }

        /**
         * Returns a list containing all elements on the shortest Path between the starting point and the given destination, 
         * both inclusive.
         * 
         * Before calling this function, the calculatePaths function of the very same DijkstrasAlgorithm instance itself
         * must have been called, otherwise the behaviour is undefined.
         * 
         * In case there is no path between the starting point and the desitination, the function returns null
         */
        public List<CheckPoint> getShortestPathTo(CheckPoint destination)
        {
            if (!isReachable(destination))
            {
                return null;
            }
            // Follows predecessors back from the destination, then reverses so the path runs from
            // start to destination.
            List<CheckPoint> shortestPath = new List<CheckPoint>(map.GetNodeCount()); // cannot take longer than all vertices existing src

            shortestPath.Add(destination);
            for (CheckPoint current = destination.ClosestPredecessor; current != null; current = current.ClosestPredecessor)
            {
                shortestPath.Add(current);
            }

            shortestPath.TrimExcess();
            shortestPath.Reverse();

            return shortestPath;
        }

        /**
         * Returns the length of the shortes path between the starting point and the given destination
         * 
         * It is mandatory, that the calculatePaths funciton has been called on the very same DijkstrasAlgorithm instance .
         * Otherwise the returned distance will lead to undefined behavioun
         * 
         * Function returns -1 if there is no path between the starting point and the given destination
         */
        public double getShortestDistanceTo(CheckPoint destination)
        {
            double shortestDistance = -1.0;

            if(isReachable(destination))
            {
                shortestDistance = destination.BestCostSoFar;
            }

            return shortestDistance;
        }

        /**
         * checks if destination is reachable, ignoring, that the given DijkstrasAlgorithm instance may not have performed a search yet
         */
        private bool isReachable(CheckPoint destination)
        {
            // Only the start may lack a predecessor and still be reachable; any other node without
            // one was never reached.
            if (destination == null || (destination.ClosestPredecessor == null && destination != startingPoint))
            {
                return false;
            }
            return true;
        }
    }
}
