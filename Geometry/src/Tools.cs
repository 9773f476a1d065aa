using System;
using System.Collections.Generic;

namespace Geometry
{
    /// <summary>
    /// Plane geometry helpers shared by the section, drawing and analysis parts. Angles of points
    /// on arcs are in degrees, 0 to 360, counted counter-clockwise from +x; arcs run
    /// counter-clockwise from P1 to P2.
    /// </summary>
    public static class Tools
    {
        public static double DistanceBetweenPoints(Point p1, Point p2)
        {
            return Math.Sqrt((p2.x - p1.x) * (p2.x - p1.x) + (p2.y - p1.y) * (p2.y - p1.y));
        }

        /// <summary>
        /// Distance from p to the infinite line through l1 and l2.
        /// </summary>
        public static double DistanceBetweenPointAndLine(Point p, Point l1, Point l2)
        {
            double L = DistanceBetweenPoints(l1, l2);
            if (L < GeometricParameters.ZeroDist)
            {
                return DistanceBetweenPoints(p, l1);
            }
            return Math.Abs((l2.x - l1.x) * (p.y - l1.y) - (l2.y - l1.y) * (p.x - l1.x)) / L;
        }

        /// <summary>
        /// Angle in degrees, in [0, 360), whose sine and cosine are given.
        /// </summary>
        public static double GetAngleInDegrees(double sin, double cos)
        {
            double a = Math.Atan2(sin, cos) * 180.0 / Math.PI;
            if (a < 0)
            {
                a += 360;
            }
            if (a >= 360)
            {
                a -= 360;
            }
            return a;
        }

        /// <summary>
        /// The point on the ray from center through p at scale times the distance of p.
        /// </summary>
        public static Point FindNewP2AfterScale(Point center, Point p, double scale)
        {
            return new Point(center.x + (p.x - center.x) * scale, center.y + (p.y - center.y) * scale);
        }

        /// <summary>
        /// Mirror image of p about the infinite line through the axis end points.
        /// </summary>
        public static Point MirrorPointAboutAxis(Point p, Segment axis)
        {
            double dx = axis.P2.x - axis.P1.x;
            double dy = axis.P2.y - axis.P1.y;
            double L2 = dx * dx + dy * dy;
            if (L2 < GeometricParameters.ZeroDist * GeometricParameters.ZeroDist)
            {
                return p.Clone();
            }
            double t = ((p.x - axis.P1.x) * dx + (p.y - axis.P1.y) * dy) / L2;
            double fx = axis.P1.x + t * dx;
            double fy = axis.P1.y + t * dy;
            return new Point(2 * fx - p.x, 2 * fy - p.y);
        }

        /// <summary>
        /// Turns a moment pair by angleInRad the same way Point.RotateSystem turns coordinates, so
        /// an angle of -theta takes moments found in a system turned by theta back.
        /// </summary>
        public static void TransformMoments(double angleInRad, double M1, double M2, out double M1new, out double M2new)
        {
            double s = Math.Sin(angleInRad);
            double c = Math.Cos(angleInRad);
            M1new = M1 * c + M2 * s;
            M2new = -M1 * s + M2 * c;
        }

        /// <summary>
        /// Signed shoelace area of the closed point ring, positive when counter-clockwise.
        /// </summary>
        public static double PolygonArea(List<Point> points)
        {
            double area = 0;
            for (int i = 0; i < points.Count; i++)
            {
                Point a = points[i];
                Point b = points[(i + 1) % points.Count];
                area += 0.5 * (a.x * b.y - b.x * a.y);
            }
            return area;
        }

        /// <summary>
        /// Even-odd ray cast against the closed ring of points; fewer than three points enclose
        /// nothing.
        /// </summary>
        public static bool PointInsideStraightPolygon(List<Point> points, Point p)
        {
            if (points.Count < 3)
            {
                return false;
            }
            bool inside = false;
            for (int i = 0, j = points.Count - 1; i < points.Count; j = i++)
            {
                Point a = points[i];
                Point b = points[j];
                if ((a.y > p.y) != (b.y > p.y))
                {
                    double xCross = a.x + (p.y - a.y) * (b.x - a.x) / (b.y - a.y);
                    if (p.x < xCross)
                    {
                        inside = !inside;
                    }
                }
            }
            return inside;
        }

        /// <summary>
        /// True when p lies strictly inside the circle, on the arc's side of its chord or on the
        /// chord; for a full circle, inside the disc.
        /// </summary>
        public static bool PointInsideArcSegment(Segment arc, Point p)
        {
            if (DistanceBetweenPoints(arc.ArcCenter, p) >= arc.Radius)
            {
                return false;
            }
            if (arc.TotalAngle == 360)
            {
                return true;
            }
            Point mid = arc.GetPointRelativeToLength(0.5);
            return Side(arc.P1, arc.P2, p) * Side(arc.P1, arc.P2, mid) >= 0;
        }

        /// <summary>
        /// Points of the arc where its tangent has the given angle in degrees, measured from the x
        /// axis, or from the y axis when fromVertical is set: for angle 0 the top (p1) and bottom
        /// (p2) points, or the right (p1) and left (p2) points. A point not on the arc comes back
        /// null; theta1 and theta2 are the points' angles about the centre. True when either is
        /// found.
        /// </summary>
        public static bool FindTangent(bool fromVertical, double angle, Segment arc, out Point p1, out double theta1, out Point p2, out double theta2)
        {
            double a = (fromVertical ? angle + 90 : angle) * Math.PI / 180.0;
            double R = arc.Radius;
            double nx = -Math.Sin(a);
            double ny = Math.Cos(a);
            p1 = new Point(arc.ArcCenter.x + R * nx, arc.ArcCenter.y + R * ny);
            p2 = new Point(arc.ArcCenter.x - R * nx, arc.ArcCenter.y - R * ny);
            theta1 = GetAngleInDegrees(ny, nx);
            theta2 = GetAngleInDegrees(-ny, -nx);
            if (fromVertical)
            {
                // The normal of a vertical tangent points to -x; the right point comes first.
                Point t = p1; p1 = p2; p2 = t;
                double th = theta1; theta1 = theta2; theta2 = th;
            }
            if (!arc.PointInSegmentCoordinateLimits(p1))
            {
                p1 = null;
            }
            if (!arc.PointInSegmentCoordinateLimits(p2))
            {
                p2 = null;
            }
            return p1 != null || p2 != null;
        }

        /// <summary>
        /// Intersection of seg with line, either of which may be an arc. The limits of each are
        /// checked only when asked; otherwise a straight segment counts as its infinite line and an
        /// arc as its full circle. excludeEnds drops points at the end of a checked segment.
        /// parallel is set for two parallel straight lines and for two arcs on one circle; they
        /// return true only when they overlap, with no points. pointAtEnd tells that p1 is an end
        /// point of either segment.
        /// </summary>
        public static bool SegmentLineIntersection(Segment seg, Segment line, out Point p1, out Point p2, out bool parallel,
            bool checkSegLimits, bool checkLineLimits, bool excludeEnds, out bool pointAtEnd)
        {
            p1 = null;
            p2 = null;
            pointAtEnd = false;
            bool coincident, tangent;
            List<Point> pts = Candidates(seg, line, out parallel, out coincident, out tangent);
            parallel = parallel || coincident;
            if (coincident)
            {
                return !(checkSegLimits && checkLineLimits) || Overlap(seg, line);
            }
            List<Point> kept = new List<Point>();
            foreach (Point p in pts)
            {
                if (checkSegLimits && !InLimits(seg, p, excludeEnds))
                {
                    continue;
                }
                if (checkLineLimits && !InLimits(line, p, excludeEnds))
                {
                    continue;
                }
                kept.Add(p);
            }
            if (kept.Count > 0)
            {
                p1 = kept[0];
                pointAtEnd = p1.Equals(seg.P1) || p1.Equals(seg.P2) || p1.Equals(line.P1) || p1.Equals(line.P2);
            }
            if (kept.Count > 1)
            {
                p2 = kept[1];
            }
            return kept.Count > 0;
        }

        /// <summary>
        /// Common points of two finite segments of any type. tangent is set when they only touch
        /// (a line tangent to an arc or two tangent arcs); coincident when they lie on one line or
        /// circle and overlap, which returns true with no points.
        /// </summary>
        public static bool GeneralSegmentIntersection(Segment s1, Segment s2, out Point p1, out Point p2, out bool tangent, out bool coincident)
        {
            bool parallel, dummy;
            bool found = SegmentLineIntersection(s1, s2, out p1, out p2, out parallel, true, true, false, out dummy);
            Candidates(s1, s2, out parallel, out coincident, out tangent);
            tangent = tangent && found;
            coincident = coincident && found;
            return found;
        }

        /// <summary>
        /// Common points of two arcs within both arcs' limits; coincide is set when both lie on one
        /// circle.
        /// </summary>
        public static bool ArcArcIntersection(Segment arc1, Segment arc2, out Point p1, out Point p2, out bool coincide)
        {
            bool dummy;
            return SegmentLineIntersection(arc1, arc2, out p1, out p2, out coincide, true, true, false, out dummy);
        }

        /// <summary>
        /// Copy of a segment moved sideways by distance, positive to the left of P1 to P2 (for an
        /// arc, towards its centre).
        /// </summary>
        public static Segment FindParallelSegmentAtDistance(Segment seg, double distance)
        {
            if (seg.Type == SegmentType.CircleArc)
            {
                double scale = (seg.Radius - distance) / seg.Radius;
                return new Segment(FindNewP2AfterScale(seg.ArcCenter, seg.P1, scale), FindNewP2AfterScale(seg.ArcCenter, seg.P2, scale), seg.Type, seg.ArcCenter);
            }
            double L = DistanceBetweenPoints(seg.P1, seg.P2);
            double nx = -(seg.P2.y - seg.P1.y) / L * distance;
            double ny = (seg.P2.x - seg.P1.x) / L * distance;
            return new Segment(new Point(seg.P1.x + nx, seg.P1.y + ny), new Point(seg.P2.x + nx, seg.P2.y + ny), SegmentType.Straight, null);
        }

        /// <summary>
        /// Offsets the polyline by dUp to its left and by dDown to its right. Neighbouring offset
        /// segments are cut or extended to meet, also at the seam of a closed polyline, so each
        /// list is a chain of pts.Count - 1 segments.
        /// </summary>
        public static void CreatePolygonFromItsCentroidLine(IList<Point> pts, double dUp, double dDown, ref List<Segment> segsUp, ref List<Segment> segsDown)
        {
            segsUp = OffsetPolyline(pts, dUp);
            segsDown = OffsetPolyline(pts, -dDown);
        }

        /// <summary>
        /// Coefficients of the line through two points, highest power first.
        /// </summary>
        public static void FitToLinearCurve(double x1, double y1, double x2, double y2, out double a1, out double a0)
        {
            double[] a = FitPolynomial(new[] { x1, x2 }, new[] { y1, y2 });
            a1 = a[1];
            a0 = a[0];
        }

        /// <summary>
        /// Coefficients of the parabola through three points, highest power first.
        /// </summary>
        public static void FitToQuadraticCurve(double x1, double y1, double x2, double y2, double x3, double y3, out double a2, out double a1, out double a0)
        {
            double[] a = FitPolynomial(new[] { x1, x2, x3 }, new[] { y1, y2, y3 });
            a2 = a[2];
            a1 = a[1];
            a0 = a[0];
        }

        /// <summary>
        /// Coefficients of the cubic through four points, highest power first.
        /// </summary>
        public static void FitToCubicCurve(double x1, double y1, double x2, double y2, double x3, double y3, double x4, double y4,
            out double a3, out double a2, out double a1, out double a0)
        {
            double[] a = FitPolynomial(new[] { x1, x2, x3, x4 }, new[] { y1, y2, y3, y4 });
            a3 = a[3];
            a2 = a[2];
            a1 = a[1];
            a0 = a[0];
        }

        // Solves the Vandermonde system by Gauss elimination with partial pivoting; a[k] is the
        // coefficient of x^k.
        private static double[] FitPolynomial(double[] x, double[] y)
        {
            int n = x.Length;
            double[,] m = new double[n, n + 1];
            for (int i = 0; i < n; i++)
            {
                for (int k = 0; k < n; k++)
                {
                    m[i, k] = Math.Pow(x[i], k);
                }
                m[i, n] = y[i];
            }
            for (int c = 0; c < n; c++)
            {
                int piv = c;
                for (int r = c + 1; r < n; r++)
                {
                    if (Math.Abs(m[r, c]) > Math.Abs(m[piv, c])) piv = r;
                }
                for (int k = 0; k <= n; k++)
                {
                    double t = m[c, k]; m[c, k] = m[piv, k]; m[piv, k] = t;
                }
                for (int r = 0; r < n; r++)
                {
                    if (r == c) continue;
                    double f = m[r, c] / m[c, c];
                    for (int k = c; k <= n; k++)
                    {
                        m[r, k] -= f * m[c, k];
                    }
                }
            }
            double[] a = new double[n];
            for (int i = 0; i < n; i++)
            {
                a[i] = m[i, n] / m[i, i];
            }
            return a;
        }

        private static List<Segment> OffsetPolyline(IList<Point> pts, double d)
        {
            List<Segment> offs = new List<Segment>();
            for (int i = 1; i < pts.Count; i++)
            {
                offs.Add(FindParallelSegmentAtDistance(new Segment(pts[i - 1], pts[i]), d));
            }
            bool closed = pts.Count > 3 && pts[0].Equals(pts[pts.Count - 1]);
            for (int i = 0; i < offs.Count; i++)
            {
                if (i == offs.Count - 1 && !closed)
                {
                    break;
                }
                Segment a = offs[i];
                Segment b = offs[(i + 1) % offs.Count];
                Point q1, q2;
                bool par, end;
                if (SegmentLineIntersection(a, b, out q1, out q2, out par, false, false, false, out end) && !par)
                {
                    a.P2 = q1.Clone();
                    b.P1 = q1.Clone();
                }
            }
            return offs;
        }

        // Sign of the side of p relative to the directed line a-b.
        private static double Side(Point a, Point b, Point p)
        {
            return Math.Sign((b.x - a.x) * (p.y - a.y) - (b.y - a.y) * (p.x - a.x));
        }

        private static bool InLimits(Segment s, Point p, bool excludeEnds)
        {
            if (excludeEnds && (p.Equals(s.P1) || p.Equals(s.P2)))
            {
                return false;
            }
            return s.PointInSegmentCoordinateLimits(p);
        }

        // Coincident segments overlap when an end of one lies within the other.
        private static bool Overlap(Segment a, Segment b)
        {
            return a.PointInSegmentCoordinateLimits(b.P1) || a.PointInSegmentCoordinateLimits(b.P2)
                || b.PointInSegmentCoordinateLimits(a.P1) || b.PointInSegmentCoordinateLimits(a.P2);
        }

        // Intersections of the carriers of a and b: infinite lines for straight segments, full
        // circles for arcs.
        private static List<Point> Candidates(Segment a, Segment b, out bool parallel, out bool coincident, out bool tangent)
        {
            parallel = false;
            coincident = false;
            tangent = false;
            List<Point> pts = new List<Point>();
            double Z = GeometricParameters.ZeroDist;
            if (a.Type == SegmentType.Straight && b.Type == SegmentType.Straight)
            {
                double d1x = a.Dx, d1y = a.Dy, d2x = b.Dx, d2y = b.Dy;
                double cross = d1x * d2y - d1y * d2x;
                double L1 = Math.Sqrt(d1x * d1x + d1y * d1y), L2 = Math.Sqrt(d2x * d2x + d2y * d2y);
                if (L1 < Z || L2 < Z)
                {
                    return pts;
                }
                if (Math.Abs(cross) <= Z * L1 * L2)
                {
                    parallel = true;
                    coincident = DistanceBetweenPointAndLine(a.P1, b.P1, b.P2) < Z;
                    return pts;
                }
                double t = ((b.P1.x - a.P1.x) * d2y - (b.P1.y - a.P1.y) * d2x) / cross;
                pts.Add(new Point(a.P1.x + t * d1x, a.P1.y + t * d1y));
            }
            else if (a.Type == SegmentType.CircleArc && b.Type == SegmentType.CircleArc)
            {
                double R1 = a.Radius, R2 = b.Radius;
                double dx = b.ArcCenter.x - a.ArcCenter.x, dy = b.ArcCenter.y - a.ArcCenter.y;
                double d = Math.Sqrt(dx * dx + dy * dy);
                if (d < Z)
                {
                    coincident = Math.Abs(R1 - R2) < Z;
                    return pts;
                }
                if (d > R1 + R2 + Z || d < Math.Abs(R1 - R2) - Z)
                {
                    return pts;
                }
                double along = (d * d + R1 * R1 - R2 * R2) / (2 * d);
                double h2 = R1 * R1 - along * along;
                double mx = a.ArcCenter.x + along * dx / d, my = a.ArcCenter.y + along * dy / d;
                if (Math.Abs(d - R1 - R2) <= Z || Math.Abs(d - Math.Abs(R1 - R2)) <= Z || h2 <= 0)
                {
                    tangent = true;
                    pts.Add(new Point(mx, my));
                    return pts;
                }
                double h = Math.Sqrt(h2);
                pts.Add(new Point(mx - h * dy / d, my + h * dx / d));
                pts.Add(new Point(mx + h * dy / d, my - h * dx / d));
            }
            else
            {
                Segment arc = a.Type == SegmentType.CircleArc ? a : b;
                Segment ln = a.Type == SegmentType.CircleArc ? b : a;
                double L = DistanceBetweenPoints(ln.P1, ln.P2);
                if (L < Z)
                {
                    return pts;
                }
                double ux = ln.Dx / L, uy = ln.Dy / L;
                // Foot of the perpendicular from the centre, and its distance from the centre.
                double t = (arc.ArcCenter.x - ln.P1.x) * ux + (arc.ArcCenter.y - ln.P1.y) * uy;
                double fx = ln.P1.x + t * ux, fy = ln.P1.y + t * uy;
                double dist = DistanceBetweenPoints(arc.ArcCenter, new Point(fx, fy));
                double R = arc.Radius;
                if (dist > R + Z)
                {
                    return pts;
                }
                if (Math.Abs(dist - R) <= Z)
                {
                    tangent = true;
                    pts.Add(new Point(fx, fy));
                    return pts;
                }
                double h = Math.Sqrt(R * R - dist * dist);
                pts.Add(new Point(fx - h * ux, fy - h * uy));
                pts.Add(new Point(fx + h * ux, fy + h * uy));
            }
            return pts;
        }
    }
}
