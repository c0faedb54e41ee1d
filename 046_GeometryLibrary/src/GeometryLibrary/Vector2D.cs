using System;

namespace GeometryLibrary
{
    /// <summary>
    /// Plain mutable 2D point or vector; instances are used as dictionary keys and graph nodes, so
    /// changing X or Y after insertion breaks lookups.
    /// </summary>
    public class Vector2D
    {
        public double X;
        public double Y;

        public Vector2D()
        {
            X = 0;
            Y = 0;
        }

        public Vector2D(double x , double y)
        {
            X = x;
            Y = y;
        }

        public static Vector2D operator -(Vector2D a, Vector2D b)
        {
            return new Vector2D(a.X - b.X, a.Y - b.Y);
        }

        public static Vector2D operator +(Vector2D a, Vector2D b)
        {
            return new Vector2D(a.X + b.X, a.Y + b.Y);
        }

        /// <summary>
        /// Returns a constant, since Equals uses a tolerance and no coordinate-based hash keeps
        /// every pair of points that Equals treats as equal in the same bucket.
        /// </summary>
        public override int GetHashCode()
        {
            return 0;
        }

        public override bool Equals(Object obj)
        {
            if (obj == null || GetType() != obj.GetType())
            {
                return false;
            }

            Vector2D p = (Vector2D) obj;
            // Equality is approximate: coordinates that differ by less than 5e-10 count as the
            // same point.
            return (Math.Abs(X - p.X) < 5e-10) && (Math.Abs(Y - p.Y) < 5e-10);
        }
    }
}
