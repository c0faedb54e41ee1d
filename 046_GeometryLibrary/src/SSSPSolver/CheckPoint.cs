/*
 * Graph node that holds Dijkstra's per-node state: the best known cost from the start and the
 * predecessor on that path, which is followed backwards to rebuild a route.
 */
using GeometryLibrary;

namespace SSSPSolver
{
    public class CheckPoint
    {
        private double bestCostSoFar;
        private CheckPoint closestPredecessor;

        public CheckPoint()
        {
            bestCostSoFar = 0.0;
            closestPredecessor = null;
        }

        public double BestCostSoFar
        {
            get { return bestCostSoFar; }
            set { bestCostSoFar = value; }
        }

        public CheckPoint ClosestPredecessor
        {
            get { return closestPredecessor; }
            set { closestPredecessor = value; }
        }

    }
}
