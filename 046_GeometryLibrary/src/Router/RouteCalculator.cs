/*
 * Answers shortest-path queries from a fixed starting point around an obstacle. Each
 * getShortestPathTo call appends the start and the destination to the stored points and rebuilds
 * the visibility graph through GraphGenerator. It then runs Dijkstra's algorithm from the start's
 * checkpoint and converts the resulting checkpoint path back to coordinates. Obstacle and Points
 * are write-only and take effect on the next query.
 */
using System;
using System.Collections.Generic;

using Graph;
using GraphBuilder;
using GeometryLibrary;
using SSSPSolver;

namespace Router
{
    public class RouteCalculator
    {
        private GraphGenerator generator;
        private DijkstrasAlgorithm pathCalculator;

        Vector2D startingPoint;
        Vector2D targetPoint;

        List<Vector2D> points;

        public RouteCalculator(Vector2D startingPoint)
        {
            if(startingPoint == null)
            {
                throw new ArgumentNullException("The starting point must not be null");
            }
            this.startingPoint = startingPoint;
            generator = new GraphGenerator();
            pathCalculator = new DijkstrasAlgorithm();

            points = new List<Vector2D>();
        }

        /// <summary>
        /// A null value makes setObstacle fall back to an empty obstacle graph.
        /// </summary>
        public UndirectedGraph<Vector2D> Obstacle
        {

            set
            {
                generator.setObstacle(value);
            }
        }

        public ICollection<Vector2D> Points
        {
            set
            {
                if(value != null)
                {
                    // Copies the given collection, so later changes by the caller do not reach the
                    // router.
                    points = new List<Vector2D>(value);
                }
                else
                {
                    points.Clear();
                }
                
            }
        }

        private void initMap()
        {
            // These appends go to the same points list on each query, so earlier start and target
            // entries stay until Points is set again.
            points.Add(startingPoint);
            points.Add(targetPoint);

            generator.setCoordinates(points);
            UndirectedGraph<CheckPoint> generatedMap = generator.getGraph();

            pathCalculator.setGraph(generatedMap);

            // The lookup is by coordinate, so it must follow getGraph, which creates the
            // checkpoints.
            CheckPoint startingCheckpoint = generator.getCheckpointForCoordinates(startingPoint);
            pathCalculator.setStartingPoint(startingCheckpoint);
            pathCalculator.calculatePaths();
        }

        public IList<Vector2D> getShortestPathTo(Vector2D dest)
        {
            if(dest == null)
            {
                throw new ArgumentNullException("The destination point must not be null");
            }

            targetPoint = dest;

            initMap();

            CheckPoint destCheckpoint = generator.getCheckpointForCoordinates(dest);
            List<CheckPoint> pathAsCheckpoints = pathCalculator.getShortestPathTo(destCheckpoint);

            List<Vector2D> pathAsPoints = null;

            // Null means the destination cannot be reached from the start. Otherwise the path runs
            // from the start to the destination, both inclusive.
            if (pathAsCheckpoints != null)
            {
                Converter<CheckPoint, Vector2D> converter = generator.getCoordinatesOfCheckpoint;

                pathAsPoints = pathAsCheckpoints.ConvertAll<Vector2D>(converter);
            }

            return pathAsPoints;
        }
    }
}
