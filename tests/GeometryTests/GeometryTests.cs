using System;
using System.Collections.Generic;
using System.Linq;
using Geometry;
using Xunit;

namespace GeometryTests
{
    public class GeometryTests
    {
        const double Tol = 1e-6;

        static Point P(double x, double y) { return new Point(x, y); }
        static Segment Line(double x1, double y1, double x2, double y2) { return new Segment(P(x1, y1), P(x2, y2)); }
        static Segment Arc(Point p1, Point p2, Point c) { return new Segment(p1, p2, SegmentType.CircleArc, c); }

        static Polygon Closed(SegmentType[] types, Point center, params Point[] pts)
        {
            var segs = new List<Segment>();
            for (int i = 0; i < pts.Length; i++)
            {
                segs.Add(new Segment(pts[i], pts[(i + 1) % pts.Length], types[i], types[i] == SegmentType.CircleArc ? center : null));
            }
            return new Polygon(segs, 0, PolygonType.Normal);
        }

        // Area of the strips, walking each strip's outline (arcs sampled finely); background
        // strips count negative, as the integrator treats them.
        static double StripArea(IEnumerable<CurviLinearPolygon> strips)
        {
            double total = 0;
            foreach (var c in strips)
            {
                if (c.Point1.y == c.Point3.y) continue;
                var ring = new List<Point> { c.Point1 };
                ring.AddRange(Side(c.RightSegment, c.Point2));
                ring.Add(c.Point3);
                ring.AddRange(Side(c.LeftSegment, c.Point4));
                total += (c.IsBackground ? -1 : 1) * Math.Abs(Tools.PolygonArea(ring));
            }
            return total;
        }

        static IEnumerable<Point> Side(Segment s, Point from)
        {
            var pts = Enumerable.Range(0, 2001).Select(i => s.GetPointRelativeToLength(i / 2000.0)).ToList();
            if (!pts[0].Equals(from)) pts.Reverse();
            return pts;
        }

        static double CreatedArea(Polygon pol, double angle)
        {
            var cr = new CLPolygonsCreator();
            cr.Polygons.Add(pol);
            cr.Create(angle, false, false);
            return StripArea(cr.CLPolygons);
        }

        [Fact]
        public void LineLineIntersections()
        {
            Point a, b; bool par, end;
            Assert.True(Tools.SegmentLineIntersection(Line(0, 0, 2, 2), Line(0, 2, 2, 0), out a, out b, out par, true, true, false, out end));
            Assert.Equal(P(1, 1), a);
            Assert.Null(b);
            // Out of the first segment's limits: found only when limits are not checked.
            Assert.False(Tools.SegmentLineIntersection(Line(0, 0, 0.5, 0.5), Line(0, 2, 2, 0), out a, out b, out par, true, true, false, out end));
            Assert.True(Tools.SegmentLineIntersection(Line(0, 0, 0.5, 0.5), Line(0, 2, 2, 0), out a, out b, out par, false, false, false, out end));
            Assert.Equal(P(1, 1), a);
            // Parallel apart: none; collinear and overlapping: true, flagged, no point.
            Assert.False(Tools.SegmentLineIntersection(Line(0, 0, 2, 0), Line(0, 1, 2, 1), out a, out b, out par, true, true, false, out end));
            Assert.True(par);
            Assert.True(Tools.SegmentLineIntersection(Line(0, 0, 2, 0), Line(1, 0, 3, 0), out a, out b, out par, true, true, false, out end));
            Assert.True(par);
            Assert.Null(a);
        }

        [Fact]
        public void LineArcIntersections()
        {
            Point a, b; bool par, end, tangent, coincident;
            // Upper half circle of radius 1 about the origin, from (1,0) to (-1,0).
            Segment half = Arc(P(1, 0), P(-1, 0), P(0, 0));
            Assert.True(Tools.SegmentLineIntersection(half, Line(-2, 0.6, 2, 0.6), out a, out b, out par, true, true, false, out end));
            Assert.Equal(new[] { -0.8, 0.8 }, new[] { a.x, b.x }.OrderBy(v => v).Select(v => Math.Round(v, 9)));
            // The lower crossings are not on the arc; without limits the full circle counts.
            Assert.False(Tools.SegmentLineIntersection(half, Line(-2, -0.6, 2, -0.6), out a, out b, out par, true, true, false, out end));
            Assert.True(Tools.SegmentLineIntersection(half, Line(-2, -0.6, 2, -0.6), out a, out b, out par, false, false, false, out end));
            Assert.NotNull(b);
            // A line touching the top is a tangent contact with one point.
            Assert.True(Tools.GeneralSegmentIntersection(half, Line(-2, 1, 2, 1), out a, out b, out tangent, out coincident));
            Assert.True(tangent);
            Assert.Equal(P(0, 1), a);
            Assert.Null(b);
        }

        [Fact]
        public void ArcArcIntersections()
        {
            Point a, b; bool coincide;
            Segment c1 = Arc(P(1, 0), P(1, 0), P(0, 0));
            Segment c2 = Arc(P(2, 0), P(2, 0), P(1, 0));
            Assert.True(Tools.ArcArcIntersection(c1, c2, out a, out b, out coincide));
            Assert.False(coincide);
            Assert.Equal(new[] { -Math.Sqrt(0.75), Math.Sqrt(0.75) }.Select(v => Math.Round(v, 9)),
                new[] { a.y, b.y }.OrderBy(v => v).Select(v => Math.Round(v, 9)));
            Assert.Equal(0.5, a.x, 9);
            // Only the upper crossing lies on an upper half arc.
            Assert.True(Tools.ArcArcIntersection(Arc(P(1, 0), P(-1, 0), P(0, 0)), c2, out a, out b, out coincide));
            Assert.True(a.y > 0);
            Assert.Null(b);
            Assert.True(Tools.ArcArcIntersection(c1, Arc(P(0, 1), P(0, 1), P(0, 0)), out a, out b, out coincide));
            Assert.True(coincide);
        }

        [Fact]
        public void PointInsideStraightAndArcPolygons()
        {
            var L = SegmentType.Straight; var A = SegmentType.CircleArc;
            Polygon square = Closed(new[] { L, L, L, L }, null, P(0, 0), P(2, 0), P(2, 2), P(0, 2));
            Assert.True(square.PointInside(P(1, 1)));
            Assert.False(square.PointInside(P(3, 1)));
            // Square with its right side bulged out by an arc about (1,1) through (2,0) and (2,2).
            Polygon bulged = Closed(new[] { L, A, L, L }, P(1, 1), P(0, 0), P(2, 0), P(2, 2), P(0, 2));
            Assert.True(bulged.PointInside(P(2.3, 1)));
            Assert.False(bulged.PointInside(P(2.5, 1)));
            Assert.True(bulged.PointInside(P(1, 1)));
        }

        [Fact]
        public void PointInsideArcSegment()
        {
            // Quarter arc from (1,0) to (0,1): its region lies between the arc and the chord.
            Segment q = Arc(P(1, 0), P(0, 1), P(0, 0));
            Assert.True(Tools.PointInsideArcSegment(q, P(0.6, 0.6)));
            Assert.False(Tools.PointInsideArcSegment(q, P(0.3, 0.3)));
            Assert.False(Tools.PointInsideArcSegment(q, P(0.8, 0.8)));
            // The same ends the other way round give the three-quarter arc, on the other side.
            Assert.True(Tools.PointInsideArcSegment(Arc(P(0, 1), P(1, 0), P(0, 0)), P(0.3, 0.3)));
        }

        [Fact]
        public void CurveFits()
        {
            // y = 2x^3 - x^2 + 3x - 5 through four points, highest power first.
            Func<double, double> f = x => 2 * x * x * x - x * x + 3 * x - 5;
            double a3, a2, a1, a0;
            Tools.FitToCubicCurve(-1, f(-1), 0.5, f(0.5), 2, f(2), 3, f(3), out a3, out a2, out a1, out a0);
            Assert.Equal(new[] { 2.0, -1, 3, -5 }, new[] { a3, a2, a1, a0 }.Select(v => Math.Round(v, 9)));
            Tools.FitToQuadraticCurve(0, 1, 1, 0, 2, 3, out a2, out a1, out a0);
            Assert.Equal(new[] { 2.0, -3, 1 }, new[] { a2, a1, a0 }.Select(v => Math.Round(v, 9)));
            Tools.FitToLinearCurve(0.002, 400, 0.004, 500, out a1, out a0);
            Assert.Equal(50000, a1, 6);
            Assert.Equal(300, a0, 6);
        }

        [Theory]
        [InlineData(0.0)]
        [InlineData(0.5)]
        public void RectangleStripsAddUpToItsArea(double angle)
        {
            var L = SegmentType.Straight;
            Polygon rect = Closed(new[] { L, L, L, L }, null, P(-1, -2), P(3, -2), P(3, 1), P(-1, 1));
            var cr = new CLPolygonsCreator();
            cr.Polygons.Add(rect);
            cr.Create(angle, false, false);
            Assert.NotEmpty(cr.CLPolygons);
            Assert.Equal(12, StripArea(cr.CLPolygons), 4);
        }

        [Fact]
        public void CircleAreas()
        {
            var disc = new List<Segment> { Arc(P(2, 0), P(2, 0), P(0, 0)) };
            Assert.Equal(Math.PI * 4, CreatedArea(new Polygon(disc, 0, PolygonType.Normal), 0), 4);
            Assert.Equal(Math.PI * 4, CreatedArea(new Polygon(disc, 0, PolygonType.DoubleArc), 0), 4);
            // A ring: outer and inner full circles in one DoubleArc polygon.
            var ring = new List<Segment> { Arc(P(2, 0), P(2, 0), P(0, 0)), Arc(P(1, 0), P(1, 0), P(0, 0)) };
            Assert.Equal(Math.PI * 3, CreatedArea(new Polygon(ring, 0, PolygonType.DoubleArc), 0), 4);
            // A quarter disc: two radii and an arc, cut at an angle.
            var sector = new List<Segment> { Line(0, 2, 0, 0), Line(0, 0, 2, 0), Arc(P(2, 0), P(0, 2), P(0, 0)) };
            Assert.Equal(Math.PI, CreatedArea(new Polygon(sector, 0, PolygonType.DoubleArc), 0.3), 4);
            // A void disc (material -1) over a background material takes its area off.
            var hole = new Polygon(disc, -1, PolygonType.DoubleArc) { BackgroundMaterialIndexProperty = 0 };
            Assert.Equal(-Math.PI * 4, CreatedArea(hole, 0.3), 4);
        }

        [Fact]
        public void ThreeArcsCutAtTheirTopsKeepTheArea()
        {
            // A 3 x 1 rectangle whose top is three quarter-circle bumps, each cut at its top.
            var segs = new List<Segment> { Line(0, 0, 3, 0), Line(3, 0, 3, 1) };
            for (int i = 3; i > 0; i--)
            {
                segs.Add(Arc(P(i, 1), P(i - 1, 1), P(i - 0.5, 0.5)));
            }
            segs.Add(Line(0, 1, 0, 0));
            double area = 3 + 3 * 0.25 * (Math.PI / 2 - 1);
            Assert.Equal(area, CreatedArea(new Polygon(segs, 0, PolygonType.Normal), 0), 4);
            var holes = new CLPolygonsCreatorHoles();
            holes.Polygons.Add(new Polygon(segs, 0, PolygonType.Normal));
            holes.Create(0);
            Assert.Equal(area, StripArea(holes.CLPolygons), 4);
        }
    }
}
