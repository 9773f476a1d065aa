/*
 * Extends Point with a coordinate copy, a difference vector and a short text form, and adds
 * comparers that judge points by a single coordinate. The equality comparers match on y (with
 * ZeroDist tolerance or exactly) or on x with tolerance, and hash that same coordinate. Their
 * static Compare methods give a sort order that returns 0 only when Point.Equals holds and
 * otherwise orders by that coordinate.
 */
using System;
using System.Collections.Generic;

namespace Geometry
{    
    /// <summary>
    /// Plain mutable 2D point. Equals (in Point.cs) matches points within ZeroDist, so list
    /// lookups elsewhere match equal coordinates.
    /// </summary>
    public partial class Point
    {
        /// <summary>
        /// Builds a fresh Point from x and y, so moving the copy leaves this point unchanged.
        /// </summary>
        public Point CloneNumbers()
        {
            Point p = new Point(x, y);
            return p;
        }

        /// <summary>
        /// Returns this minus p: for this = (3, 5) and p = (1, 2) the result is (2, 3).
        /// </summary>
        internal Point Vector_DistanceFromPoint(Point p)
        {
            return new Point(x - p.x, y - p.y);
        }

        public override string ToString()
        {
            // The float casts shorten the printed digits, so the text is for display and may not
            // read back as the same doubles.
            return "{" + ((float)x).ToString() + "," + ((float)y).ToString() + "}";
        }
    }

    public class PointCordYComparer : IEqualityComparer<Point>
    {
        bool IEqualityComparer<Point>.Equals(Point p1, Point p2)
        {
            return Math.Abs(p1.y - p2.y) < GeometricParameters.ZeroDist;
        }

        public static int ComparePointsByYCordinate(Point p1, Point p2)
        {
            // Returns 0 only for points equal within ZeroDist. Two different points with equal y
            // compare as -1.
            if (p1.Equals(p2))
            {
                return 0;
            }
            else if (p1.y > p2.y)
            {
                return 1;
            }
            else
            {
                return -1;
            }
        }

        int IEqualityComparer<Point>.GetHashCode(Point p)
        {
            return p.y.GetHashCode();
        }
    }

    /// <summary>
    /// Same as PointCordYComparer except that y must match exactly, with no tolerance.
    /// </summary>
    public class _PointCordYComparer : IEqualityComparer<Point>
    {
        bool IEqualityComparer<Point>.Equals(Point p1, Point p2)
        {
            return p1.y == p2.y;
        }

        public static int ComparePointsByYCordinate(Point p1, Point p2)
        {
            if (p1.Equals(p2))
            {
                return 0;
            }
            else if (p1.y > p2.y)
            {
                return 1;
            }
            else
            {
                return -1;
            }
        }

        int IEqualityComparer<Point>.GetHashCode(Point p)
        {
            return p.y.GetHashCode();
        }
    }

    public class PointCordXComparer : IEqualityComparer<Point>
    {
        bool IEqualityComparer<Point>.Equals(Point p1, Point p2)
        {
            return Math.Abs(p1.x - p2.x) < GeometricParameters.ZeroDist;
        }

        public static int ComparePointsByXCordinate(Point p1, Point p2)
        {
            if (p1.Equals(p2))
            {
                return 0;
            }
            else if (p1.x > p2.x)
            {
                return 1;
            }
            else
            {
                return -1;
            }
        }

        int IEqualityComparer<Point>.GetHashCode(Point p)
        {
            return p.x.GetHashCode();
        }
    }
}
