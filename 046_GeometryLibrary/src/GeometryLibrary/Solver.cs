/*
 * Provides planar geometry helpers: Euclidean distance, orientation and left-of tests,
 * infinite-line intersection, clipping a segment against a convex polygon, and a Graham-scan
 * convex hull. getOrientationOfPoint is the shared primitive: isLeft wraps it, the hull's sort
 * comparator calls it directly, and both the hull's turn test and the parallel-edge case of
 * clipping use isLeft. clipSegmentToPolygon calls getIntersection once per polygon edge, and
 * intersectsPolygon reduces the clipped parameter range to a yes or no. The hull calculator keeps
 * its working list and stack in fields that each call resets, and calculateConvexHull creates a
 * new instance for each request.
 */
using System;
using System.Collections.Generic;
using System.Linq;


namespace GeometryLibrary
{
    public class Solver
    {
        /// <summary>
        /// Euclidean distance; e.g. (0,0) and (3,4) give sqrt(9 + 16) = 5.
        /// </summary>
        public static double calculateDistance(Vector2D a, Vector2D b)
        {
            double deltaX = Math.Pow(b.X - a.X,2);
            double deltaY = Math.Pow(b.Y - a.Y,2);

            return Math.Sqrt(deltaX + deltaY);
        }
        /**
	    * determines the orientation of point c with respect to the direction defined by a and b
	    * @returns -1, 0 or 1
	    */
        public static int getOrientationOfPoint(Vector2D a, Vector2D b, Vector2D c)
        {
            // tmpB - tmpA is the negated cross product of (b-a) and (c-a), so -1 means c lies
            // counter-clockwise of a→b in a y-up frame and 0 means collinear; e.g. a=(0,0),
            // b=(1,0), c=(0,1) gives tmpA=1, tmpB=0 and a result of -1.
            double tmpA = (b.X - a.X) * (c.Y - a.Y);
            double tmpB = (c.X - a.X) * (b.Y - a.Y);

            return Math.Sign(tmpB - tmpA);
        }

        /**
        * determines if a given point is left of the direction of a segment
        */
        public static bool isLeft(Line2D direction, Vector2D c)
        {
            Vector2D a = direction.Origin;
            Vector2D b = direction.Destination;
            return isLeft(a, b, c);
        }

        /**
        * determines if a point c is left of the direction of line (a,b)
        */
        public static bool isLeft(Vector2D a, Vector2D b, Vector2D c)
        {
            // Only a strict turn counts, so a point collinear with a and b (orientation 0) is not
            // left.
            return getOrientationOfPoint(a, b, c) == -1;
        }

        /**
        * uses the Graham-scan algorithm to find the convex hull of a set of points
        */
        public static IList<Vector2D> calculateConvexHull(IEnumerable<Vector2D> points)
        {
            // A new calculator per call, because it keeps its working list and stack in fields.
            ConvexHullCalculator convexHullCalculator = new ConvexHullCalculator();
            return convexHullCalculator.calculateConvexHull(points);
        }

        private static double dotProduct(Vector2D a, Vector2D b)
        {
            return (a.X * b.X + a.Y * b.Y);
        }

        /// <summary>
        /// Turns (x,y) into (-y,x), a counter-clockwise quarter turn, so the result points to the
        /// left of vec; e.g. (1,0) becomes (0,1).
        /// </summary>
        private static Vector2D rotate90DegCcw(Vector2D vec)
        {
            return new Vector2D(-vec.Y, vec.X);
        }

        /// <summary>
        /// Returns the parameter t at which line1's infinite line, Origin + t·(Destination −
        /// Origin), meets line2's infinite line. t is not limited to [0,1], and line2's extent is
        /// ignored. It solves normal2·(line1.Origin + t·d1 − line2.Origin) = 0, giving t =
        /// −(normal2·ap)/(normal2·d1).
        /// </summary>
        public static LineIntersectionType getIntersection(Line2D line1, Line2D line2)
        {
            Vector2D d1 = line1.Destination - line1.Origin;
            Vector2D d2 = line2.Destination - line2.Origin;
            Vector2D ap = line1.Origin - line2.Origin;

            Vector2D normal2 = rotate90DegCcw(d2);

            LineIntersectionType result = new LineIntersectionType();

            // d is zero when d1 is parallel to line2 or either direction is zero. That leaves the
            // default PAR_OR_COLL result, whose fraction cannot be read.
            double d = dotProduct(normal2, d1);
            if (d != 0) //if d is zero, lines are paralell and there is no unique intersection
            {
                double dotp = dotProduct(normal2, ap);
                // e.g. line1 (0,0)→(10,0) and line2 (2,-1)→(2,1): d2=(0,2), normal2=(-2,0),
                // ap=(-2,1), d=-20, dotp=4, fraction=0.2, which is the point (2,0).
                double fraction = -(dotp / d);

                result = new LineIntersectionType(fraction);
            }

            return result;
        }

        /// <summary>
        /// Narrows the segment's parameter range [0,1] by treating the side right of each directed
        /// edge as inside. Edges run from the previous vertex to the next, starting with
        /// last→first. An edge the segment crosses from left to right raises the entry bound, and
        /// an edge crossed from right to left lowers the exit bound. An edge parallel to the
        /// segment, with the segment origin on its left, empties the result. The range equals the
        /// inside part for a convex polygon whose interior lies right of every edge.
        /// </summary>
        public static ClippedSegmentBoundaries clipSegmentToPolygon(Line2D segment, IList<Vector2D> polygon)
        {
            ClippedSegmentBoundaries result =null;

            int lastIdx = polygon.Count - 1;
            Vector2D currentPoint = null;
            
            if(lastIdx >= 0)
            {
                // Starting from the last vertex makes the first edge the closing edge last→first,
                // so each edge is visited once.
                currentPoint = polygon[lastIdx];
            }

            // highest is the entry bound and lowest is the exit bound; starting them at 0 and 1
            // keeps the result within the segment itself.
            double highestClipFraction = 0.0;
            double lowestClipFraction = 1.0;

            // With fewer than two vertices there is no edge, so the result is empty.
            if (polygon.Count < 2)
            {
                result = new ClippedSegmentBoundaries();
            }
            else
            {
                foreach (Vector2D nextPoint in polygon)
                {
                    Line2D polygonEdge = new Line2D(currentPoint, nextPoint);
                    Vector2D edge90DegCcw = rotate90DegCcw(polygonEdge.Direction);

                    Vector2D segmentDirection = segment.Direction;

                    // The sign tells how the segment crosses this edge's line: positive heads to
                    // the edge's left (outside), negative to its right (inside), and zero means
                    // parallel.
                    double dotp = dotProduct(segmentDirection, edge90DegCcw);

                    LineIntersectionType intersectionType = getIntersection(segment, polygonEdge);

                    if (dotp > 0)
                    {
                        // dotp equals the d computed in getIntersection, so when it is non-zero
                        // the intersection is SKEW and this call cannot throw.
                        double fraction = intersectionType.getFractionalPosition();
                        if (fraction < lowestClipFraction)
                        {
                            lowestClipFraction = fraction;
                        }
                    }
                    else if (dotp < 0)
                    {
                        double fraction = intersectionType.getFractionalPosition();
                        if (fraction > highestClipFraction)
                        {
                            highestClipFraction = fraction;
                        }
                    }
                    else if (isLeft(polygonEdge, segment.Origin))
                    {
                        // A parallel edge cannot bound the range. If the origin, and so the whole
                        // segment, lies strictly left of it, the segment misses the polygon.
                        // Collinear with the edge counts as not left and moves on.
                        result = new ClippedSegmentBoundaries();
                        break;
                    }

                    currentPoint = nextPoint;
                }
                if (result == null)
                {
                    // e.g. segment (0,0)→(10,0) against the square (2,1),(4,1),(4,-1),(2,-1). Edge
                    // (2,-1)→(2,1) gives entry 0.2 and edge (4,1)→(4,-1) gives exit 0.4. The
                    // horizontal edges are parallel with the origin on their right, so the result
                    // is [0.2, 0.4]. An entry above the exit makes the constructor return an empty
                    // result.
                    result = new ClippedSegmentBoundaries(highestClipFraction, lowestClipFraction);
                }
            }

            return result;
        }

        public static bool intersectsPolygon(Line2D segment, IList<Vector2D> polygon)
        {
            ClippedSegmentBoundaries clippedSegment = clipSegmentToPolygon(segment, polygon);

            bool intersects = false;
            if (!clippedSegment.Empty)
            {
                // Only a clipped part longer than 5e-10 in parameter units counts, so a range of
                // zero or near-zero length counts as no intersection. Because the parameter is
                // relative, the tolerance scales with the segment's length.
                intersects = (clippedSegment.Begin + 5e-10) < clippedSegment.End;
            }
            return intersects;
        }

        /// <summary>
        /// Result of getIntersection: either PAR_OR_COLL with no fraction, or SKEW carrying the
        /// parameter along the first line.
        /// </summary>
        public class LineIntersectionType
        {
            private enum Relation
            {
                PAR_OR_COLL,
                SKEW
            }
            private Relation type;
            private double fraction;

            public LineIntersectionType()
            {
                type = Relation.PAR_OR_COLL;
            }
            public LineIntersectionType(double t)
            {
                fraction = t;
                type = Relation.SKEW;
            }
            public bool areSkew()
            {
                return type == Relation.SKEW;
            }
            public double getFractionalPosition()
            {
                if (type != Relation.SKEW)
                {
                    throw new InvalidOperationException("There is no singular intersection");
                }
                return fraction;
            }
        }

        /// <summary>
        /// Parameter range [Begin, End] of the segment left after clipping, where 0 is the segment
        /// origin and 1 its destination. Begin and End throw while Empty is true.
        /// </summary>
        public class ClippedSegmentBoundaries
        {
            private bool isEmpty;
            private double firstBound;
            private double secondBound;

            public ClippedSegmentBoundaries()
            {
                isEmpty = true;
            }

            public ClippedSegmentBoundaries(double firstBnd, double secondBnd)
            {
                // Reversed bounds mean the entry lies after the exit, so nothing remains. Equal
                // bounds still give a non-empty range of zero length.
                if (firstBnd > secondBnd)
                {
                    isEmpty = true;
                    return;
                }
                isEmpty = false;
                firstBound = firstBnd;
                secondBound = secondBnd;
            }

            public double Begin
            {
                get
                {
                    if (isEmpty)
                    {
                        throw new InvalidOperationException("empty segment");
                    }
                    return firstBound;
                }
            }

            public double End
            {
                get
                {
                    if (isEmpty)
                    {
                        throw new InvalidOperationException("empty segment");
                    }
                    return secondBound;
                }
            }

            public bool Empty
            {
                get
                {
                    return isEmpty;
                }
            }
        }

        /// <summary>
        /// Graham scan. prepareData picks a pivot, sorts the other points by angle around it, drops
        /// points collinear with the pivot that lie nearer than another, and seeds the stack with
        /// the first two points. calculateConvexHull then takes each further point, dropping stack
        /// entries until the last edge turns left toward it.
        /// </summary>
        private class ConvexHullCalculator
        {
            private List<Vector2D> listOfPoints;
            private Stack<Vector2D> convexHull;

            private void prepareData(IEnumerable<Vector2D> points)
            {
                Vector2D topMostPoint = null;

                foreach (Vector2D point in points)
                {
                    // The pivot is the point with the largest X, with ties broken by larger Y, so
                    // every other point lies at X ≤ pivot.X, within a half-turn as seen from the
                    // pivot.
                    if (topMostPoint == null || ((point.X > topMostPoint.X) || (point.X == topMostPoint.X && point.Y > topMostPoint.Y)))
                    {
                        topMostPoint = point;
                    }
                    listOfPoints.Add(point);
                }


                // Swapping moves the pivot to index 0 so that the sort can leave it out.
                int idxOfTopMost = listOfPoints.IndexOf(topMostPoint);

                //swap element of known idx
                listOfPoints[idxOfTopMost] = listOfPoints[0];
                listOfPoints[0] = topMostPoint;
                //now sort all elements except topMostPoint

                int numPoints = listOfPoints.Count;

                AngularRelationComparer comp = new AngularRelationComparer(listOfPoints[0]);

                // Sorts indices 1 to n-1 only; meanwhile the comparator records the nearer point
                // of each collinear pair it compares.
                listOfPoints.Sort(1, numPoints - 1, comp);

                foreach (Vector2D redundantPoint in comp.getRedundantPoints())
                {
                    // IndexOf uses Vector2D.Equals, so it finds the first point within tolerance
                    // after the pivot, which may differ from the recorded instance.
                    int redundantIdx = listOfPoints.IndexOf(redundantPoint, 1);
                    // A recorded point may already have been removed through an earlier equal
                    // entry, in which case IndexOf gives -1 and nothing is removed.
                    if (redundantIdx >= 0)
                    {
                        listOfPoints.RemoveAt(redundantIdx);
                    }
                }

                // After reversing, the pivot sits at the end and the angular order runs backwards
                // from it. getNextPoint removes from the end, so it yields the pivot first and
                // then the points in increasing angle.
                listOfPoints.Reverse(); //we need index access for iteration since there seems to be no iterator-method for removing elements from a list during iteration...

                // Seeds the stack with the pivot and the first sorted point; with a single input
                // point only the pivot is pushed.
                for (int i = 0; i < 2; i++)
                {
                    Vector2D next = getNextPoint();

                    if(next != null)
                    {
                        convexHull.Push(next);
                    }
                }

            }

            /// <summary>
            /// Removes and returns the last list element, or returns null when the list is empty,
            /// which ends the scan.
            /// </summary>
            private Vector2D getNextPoint()
            {
                int lastIdx = listOfPoints.Count - 1;
                Vector2D next = null;
                if (lastIdx >= 0)
                {
                    next = listOfPoints[lastIdx];

                    listOfPoints.RemoveAt(lastIdx);
                }
                return next;
            }

            public IList<Vector2D> calculateConvexHull(IEnumerable<Vector2D> points)
            {
                listOfPoints = new List<Vector2D>();
                convexHull = new Stack<Vector2D>();


                // A null or empty input gives an empty list. MoveNext on a separate enumerator
                // only checks for a first element, and prepareData enumerates points again.
                if (points == null || !points.GetEnumerator().MoveNext())
                {
                    return listOfPoints;
                }
                prepareData(points);

                Vector2D next = getNextPoint();
                while (next != null)
                {
                    // The top two stack entries form the last hull edge. If next turns left of it,
                    // both go back with next on top and a new point is fetched; otherwise the top
                    // stays dropped and the same next is tested again.
                    Vector2D right = convexHull.Pop();
                    Vector2D left = convexHull.Peek();
                    if (Solver.isLeft(left, right, next))
                    {
                        convexHull.Push(right);
                        convexHull.Push(next);
                        next = getNextPoint();
                    }
                }

                // listOfPoints is empty here, so the result holds only the stack. A Stack
                // enumerates from the last pushed point down to the pivot, which is the reverse of
                // the scan order.
                listOfPoints.AddRange(convexHull); //all points of hull are sorted -> result is sorted 

                return listOfPoints;
            }

            private class AngularRelationComparer : IComparer<Vector2D>
            {
                private Vector2D pivot;
                private List<Vector2D> redundantPoints;

                public AngularRelationComparer(Vector2D pivot)
                {
                    if (pivot == null)
                    {
                        throw new NotSupportedException("a point reference cannot be null");
                    }
                    this.pivot = pivot;
                    redundantPoints = new List<Vector2D>();
                }

                /// <summary>
                /// Nulls sort before non-nulls, and two nulls compare equal.
                /// </summary>
                public int Compare(Vector2D vectorA, Vector2D vectorB)
                {
                    int relation = 0;

                    if (vectorA == null || vectorB == null)
                    {
                        if (vectorB != null)
                        {
                            relation = -1;
                        }
                        else if (vectorA != null)
                        {
                            relation = 1;
                        }
                    }
                    else if (vectorA == vectorB) //only a reference comparison -> items have to be the same reference
                    {
                        relation = 0; //they are the same, return zero
                    }
                    else
                    {
                        // Orders points by their angle around the pivot; collinear pairs are
                        // ordered by distance and the closer one is marked redundant.
                        relation = Solver.getOrientationOfPoint(pivot, vectorB, vectorA);

                        // The result is the sign of cross(B−pivot, A−pivot), so a negative value
                        // puts A first when A lies clockwise of B. This gives counter-clockwise
                        // order around the pivot in a y-up frame.
                        relation *= -1; //inverse relation sign that it behaves like the compareTo() function of java

                        if (relation == 0) //if equal, just get the point with closer distance
                        {
                            double distA = Solver.calculateDistance(pivot, vectorA);
                            double distB = Solver.calculateDistance(pivot, vectorB);

                            if (distA < distB)
                            {
                                redundantPoints.Add(vectorA);
                                relation = -1;
                            }
                            else
                            {
                                redundantPoints.Add(vectorB);
                                // Equal distances mean both points sit at the same position; B is
                                // recorded and the pair compares equal.
                                relation = distA > distB ? 1 : 0;
                            }
                        }
                    }

                    return relation;
                }
                public List<Vector2D> getRedundantPoints()
                {
                    return redundantPoints;
                }
            }
        }
    }
}
