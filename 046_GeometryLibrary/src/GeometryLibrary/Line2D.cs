/*
 * Holds a directed segment from Origin to Destination. Solver uses the direction from origin to
 * destination both for left-of tests and for the segment parameter, where 0 is Origin and 1 is
 * Destination.
 */
namespace GeometryLibrary
{
    public class Line2D
    {
        Vector2D origin;
        Vector2D destination;

        public Line2D(Vector2D origin, Vector2D destination)
        {
            this.origin = origin;
            this.destination = destination;
        }

        public Vector2D Origin
        {
            get
            {
                return origin;
            }
        }
        public Vector2D Destination
        {
            get
            {
                return destination;
            }
        }
        /// <summary>
        /// Recomputed on each read, so its length equals the segment's length; e.g. (1,2) to (4,6)
        /// gives (3,4).
        /// </summary>
        public Vector2D Direction
        {
            get
            {
                return (destination - origin);
            }
        }
            
    }
}
