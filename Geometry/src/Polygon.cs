/*
 * Holds a chain of straight and circle-arc Segments, treated as a closed boundary, with material
 * indices, and answers geometric questions about it. Vertex lists come from segment endpoints:
 * GetPoints gives distinct endpoints and _GetPoints gives the start point of each segment in
 * order. The signed area and the point tests work on that vertex ring with arcs replaced by
 * chords. PointInside chooses its rule by PolygonType, and PolygonInsidePolygon builds on it.
 * RotateSystem, TranslateOrigin and Clone return new polygons, while TranslateOrigin2 moves the
 * existing Point objects in place, which also moves them for any other holder.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace Geometry
{
    /// <summary>
    /// PointInside has a branch for Normal, InvertedArc and DoubleArc; StraightNonConvex has none
    /// and so always tests as outside.
    /// </summary>
    public enum PolygonType { Normal, DoubleArc, InvertedArc, StraightNonConvex }

    [Serializable]
    public class Polygon
    {
        /// <summary>
        /// Compared by neither Equals method, but carried over by RotateSystem, TranslateOrigin and
        /// Clone.
        /// </summary>
        public int MaterialIndexProperty;
        public PolygonType Type; public bool IsReinforcement;
        // only used for reinforcement polys 
        // this is because when growing a reinforcement, even though it will essentially become a truss system
        // we want to keep it constant throughout design genetics
        public bool KeepConstantDuringDesign;
        /// <summary>
        /// Counts segments, not distinct points: a polygon made of a single arc segment has 1 side.
        /// </summary>
        public int sides
        {
            get { return Segments.Count; }
        }

        public List<Segment> Segments = new List<Segment>();

        /// <summary>
        /// -1 is the default; unlike MaterialIndexProperty it takes part in Equals, and all three
        /// copying methods keep it.
        /// </summary>
        public int BackgroundMaterialIndexProperty = -1;

        /// <summary>
        /// Among this class's methods, only Clone copies it.
        /// </summary>
        public double GrowFactor = 1;

        public Polygon()
        {

        }

        public Polygon(List<Segment> _Segments, int _Property, PolygonType _Type)
        {
            Segments.Clear();
            // Copies the list but not the Segment objects: later changes to the caller's list do
            // not reach this polygon, while changes to a shared segment do.
            Segments = new List<Segment>(_Segments);
            MaterialIndexProperty = _Property;
            Type = _Type;
        }

        /// <summary>
        /// Distinct endpoints in first-seen order. Distinct means by Point.Equals, so coordinates
        /// within ZeroDist of a listed point are not added again.
        /// </summary>
        public List<Point> GetPoints
        {
            get
            {
                List<Point> PointsInPoly = new List<Point>();

                foreach (var item in Segments)
                {
                    if (!PointsInPoly.Contains(item.P1))
                    {
                        PointsInPoly.Add(item.P1);
                    }
                    if (!PointsInPoly.Contains(item.P2))
                    {
                        PointsInPoly.Add(item.P2);
                    }
                }

                return PointsInPoly;
            }
        }

        /// <summary>
        /// One point per segment, the P1 of each in segment order, with no duplicate removal. For
        /// segments A→B, B→C, C→A this gives [A, B, C], the vertex ring that PointInside and
        /// SignedAreaStraightEdges rely on.
        /// </summary>
        public List<Point> _GetPoints
        {
            get
            {
                List<Point> PointsInPoly = new List<Point>();

                foreach (var item in Segments)
                {
                    PointsInPoly.Add(item.P1);
                }

                return PointsInPoly;
            }
        }

        public List<Point> GetPointsCounterClockwise
        {
            get
            {
                // return the polygon points ordered counter-clockwise
                List<Point> Points = GetPoints;
                // GetPoints builds a new list on each call, so the reversal changes only the
                // returned list. A negative shoelace area means clockwise order here, so reversing
                // yields counterclockwise.
                if (SignedAreaStraightEdges() < 0)
                {
                    Points.Reverse();
                }
                return Points;
            }
        }

        /// <summary>
        /// Each hit point is added together with its segment, so PointsOfIntersection and
        /// IntersectedSegments stay index-aligned, and a segment that yields two points appears
        /// twice. Segments that coincide with the line add no points and go to CoincidentLines
        /// instead.
        /// </summary>
        public List<Point> GetIntersectionsWithStraightLine(Segment StraightLine,
            out List<Segment> CoincidentLines, out List<Segment> IntersectedSegments)
        {
            if (StraightLine.Type != SegmentType.Straight)
            {
                throw new Exception("Error!");
            }

            CoincidentLines = new List<Segment>();
            IntersectedSegments = new List<Segment>();

            List<Point> PointsOfIntersection = new List<Point>();
            bool coincide;
            // Both are set by each Tools call through out; the null checks below skip whichever of
            // the two points the call left null.
            Point pIntersect = null;
            Point pIntersect2 = null;
            foreach (var polySeg in Segments)
            {

                bool PointOnItsStrEdge;
                if (Tools.SegmentLineIntersection(polySeg, StraightLine, out pIntersect, out pIntersect2, out coincide, true, true, false, out PointOnItsStrEdge))
                {
                    if (!coincide)
                    {
                        if (pIntersect != null)
                        {
                            PointsOfIntersection.Add(pIntersect);
                            IntersectedSegments.Add(polySeg);
                        }
                        if (pIntersect2 != null)
                        {
                            PointsOfIntersection.Add(pIntersect2);
                            IntersectedSegments.Add(polySeg);
                        }
                    }
                    else
                    {
                        CoincidentLines.Add(polySeg);
                    }
                }

            }
            return PointsOfIntersection;
        }

        public bool PointInside(Point p)
        {
            // Arcs are reduced to their chords in this vertex ring; the branches below add back or
            // cut away the area between each arc and its chord.
            List<Point> PolyPoints = _GetPoints;

            if (Type == PolygonType.Normal)
            {
                // first ray cast

                if (Tools.PointInsideStraightPolygon(PolyPoints, p))
                {
                    // there can be triangles that have an arc-edge that modelled as straigh-edge, from the intersection checker, because the pf is small.
                    // in this case, we want to say that there can be nothing but air outside this arc edge touching the triangle
                    // therefore, we say the point is outside the polygon 

                    foreach (var seg in this.Segments)
                    {
                        if(seg.Type == SegmentType.CircleArc)
                        {
                            // The arc midpoint shows which side of the chord the arc bulges to:
                            // inside the chord polygon means it curves inward, and only then can
                            // the arc region remove p.
                            Point pmid = seg.GetPointRelativeToLength(0.5);
                            if(Tools.PointInsideStraightPolygon(PolyPoints, pmid))
                            {
                                if(Tools.PointInsideArcSegment(seg, p))
                                {
                                    return false;
                                }
                            }
                        }
                    }
                    return true;
                }
                else
                {
                   // p lies outside the chord polygon, but it can still belong to the shape on a
                   // chord or in the region of an arc bulging outward.
                   foreach(var seg in this.Segments)
                    {
                        if(seg.Type == SegmentType.CircleArc)
                        {
                            // we have already did the ray cast - so we do the polygon
                            List<Segment> S = new List<Segment>();
                            // Rebuilds the chords between consecutive vertices, and LAST closes
                            // the ring: vertices [A, B, C] give A-B, B-C and C-A. The same chord
                            // polygon is rebuilt for every arc the loop meets.
                            for(int i = 0; i < PolyPoints.Count; i++)
                            {
                                if (i > 0)
                                {
                                    Segment ss = new Segment(PolyPoints[i - 1], PolyPoints[i], SegmentType.Straight, null);
                                    S.Add(ss);
                                }
                            }
                            Segment LAST = new Segment(PolyPoints[PolyPoints.Count - 1], PolyPoints[0], SegmentType.Straight, null);
                            S.Add(LAST);

                            Polygon chordPolygon = new Polygon(S, 0, PolygonType.Normal);

                            // A point lying on any chord counts as inside.
                            if (chordPolygon.PointOnPolygonEdges(p))
                            {
                                return true;
                            }

                            // Outside the chords but inside this arc's region means p sits in an
                            // outward bulge, which belongs to the shape.
                            if (!Tools.PointInsideStraightPolygon(PolyPoints, p) && Tools.PointInsideArcSegment(seg, p))
                            {
                                return true;
                            }
                        }
                    }
                    return false;
                }
            }
            else if (this.Type == PolygonType.InvertedArc)
            {
                // An inverted arc cuts its region out of the chord polygon, so a point in any
                // arc's region is outside regardless of the chords.
                foreach(var seg in Segments)
                {
                    if(seg.Type == SegmentType.CircleArc)
                    {
                        if(Tools.PointInsideArcSegment(seg, p))
                        {
                            return false;
                        }
                    }
                }

                List<Segment> S = new List<Segment>();
                for (int i = 0; i < PolyPoints.Count; i++)
                {
                    if (i > 0)
                    {
                        Segment ss = new Segment(PolyPoints[i - 1], PolyPoints[i], SegmentType.Straight, null);
                        S.Add(ss);
                    }
                }
                Segment LAST = new Segment(PolyPoints[PolyPoints.Count - 1], PolyPoints[0], SegmentType.Straight, null);
                S.Add(LAST);

                Polygon chordPolygon = new Polygon(S, 0, PolygonType.Normal);

                // The chord polygon is Normal and all straight, so this recursion takes the Normal
                // branch, finds no arcs and returns the plain straight-polygon result.
                if (chordPolygon.PointInside(p))
                {
                    return true;
                }

                return false;
            }
            else if (this.Type == PolygonType.DoubleArc)
            {
                //verify that its not just one arc - in that case there are no straight segments
                double MinRadius = double.MaxValue; double MaxRadius = double.MinValue;
                bool firstArcFound = false; double firstArcRadius = 0.0;
                bool different = false;

                // Collects the smallest and largest arc radius and whether any arc differs from
                // the first by more than ZeroDist; straight segments are ignored.
                foreach (Segment s in this.Segments)
                {
                    if (s.Type == SegmentType.CircleArc)
                    {
                        MinRadius = Math.Min(MinRadius, s.Radius);
                        MaxRadius = Math.Max(MaxRadius, s.Radius);

                        if (!firstArcFound)
                        {
                            firstArcFound = true; firstArcRadius = s.Radius;
                        }
                        else
                        {
                            // Arcs split from one circle differ in radius by rounding only.
                            if (Math.Abs(s.Radius - firstArcRadius) > GeometricParameters.ZeroDist)
                            {
                                different = true;
                            }
                        }
                    }
                }

                // When every arc shares one radius the shape is a full disc, so MinRadius becomes
                // 0 and only MaxRadius bounds it; radii 2 and 5 instead keep the ring between 2
                // and 5.
                if(!different)
                {
                    // otherwise it wouldnt be a closed polygon and indicates a bug
                    MinRadius = 0.0;
                    // degenerate case - allowed to have circle polygon, and inverted arc prioly because of non convex
                }

                // After the reset above, arcs that differ leave MinRadius below MaxRadius, so
                // equality here is reached only when every arc has radius 0.
                if (MinRadius == MaxRadius)
                {
                    return false;
                }

                // is the point inside just the circle?
                double distFromCenter = 0.0;
                // Distance is taken from the first arc's center only, so the radius tests treat
                // every arc as sharing that center.
                foreach (Segment s in this.Segments)
                {
                    if (s.Type == SegmentType.CircleArc)
                    {
                        distFromCenter = Tools.DistanceBetweenPoints(s.ArcCenter, p);
                        break;
                    }
                }

                bool dothecheck = false;

                // Disc case: anything closer than MaxRadius. Ring case: strictly between the
                // radii, so with radii 2 and 5 a distance of 3 passes and distances of 1 or 5
                // fail.
                if (MinRadius == 0)
                {
                    dothecheck = distFromCenter < MaxRadius;
                }
                else
                {
                    dothecheck = distFromCenter < MaxRadius && distFromCenter > MinRadius;
                }

                if (dothecheck)
                {
                    // are we in the bounds of an arc?
                    foreach (Segment s in this.Segments)
                    {
                        if (s.Type == SegmentType.CircleArc)
                        {
                            // Being within the radii is not enough; p must also pass
                            // PointInSegmentCoordinateLimits for at least one arc.
                            if (s.PointInSegmentCoordinateLimits(p))
                            {
                                return true;
                            }
                        }
                    }
                    return false; // we are between the two radii, but from the bounds of the polygon.
                }
                return false;
            }



            // StraightNonConvex and any other type end here, so such polygons contain no point.
            return false;
            // should NEVER get here
        }

        /// <summary>
        /// True as soon as any segment's PointOnSegment accepts p; a polygon with no segments
        /// returns false.
        /// </summary>
        public bool PointOnPolygonEdges(Point p)
        {
            foreach(var seg in this.Segments)
            {
                if(seg.PointOnSegment(p))
                {
                    return true;
                }
            }
            return false;
        }

        public bool PolygonInsidePolygon(Polygon OutPolygon)
        {
            // check whether this polygon is inside the outPolygon

            // hack to speed up check
            if (this.Segments.Count == 1 && OutPolygon.Segments.Count == 1 &&
                this.Segments[0].Type == SegmentType.CircleArc && OutPolygon.Segments[0].Type == SegmentType.CircleArc)
            {
                // Fast path for two single-arc polygons: an actual crossing rules out containment.
                // Otherwise the inner one counts as inside only when the outer holds its center
                // and has a strictly larger radius, so two identical circles give false.
                Point _p1 = null; Point _p2 = null; bool coincide;

                bool doIntersect = Tools.ArcArcIntersection(this.Segments[0], OutPolygon.Segments[0], out _p1, out _p2, out coincide);

                if (!coincide & doIntersect)
                {
                    return false;
                }

                if (OutPolygon.PointInside(this.Segments[0].ArcCenter) && OutPolygon.Segments[0].Radius > this.Segments[0].Radius)
                {
                    // well we check the center
                    return true;
                }
                return false;
            }

            // General case: every distinct vertex and each arc midpoint must pass
            // OutPolygon.PointInside, and the first point that fails returns false.
            List<Point> Coordinates = this.GetPoints;

            // we also need to check the middle of the arcs
            foreach (Segment seg in this.Segments)
            {
                if (seg.Type == SegmentType.CircleArc)
                {
                    Point middle = seg.GetPointRelativeToLength(0.5);

                    // Contains compares coordinates within ZeroDist, so a midpoint equal to a
                    // vertex is not added twice.
                    if (!Coordinates.Contains(middle))
                    {
                        Coordinates.Add(middle);
                    }
                }
            }

            // now check
            foreach (Point p in Coordinates)
            {
                if (!OutPolygon.PointInside(p))
                {
                    return false;
                }
            }

            return true;
        }

        public double SignedAreaStraightEdges()// for polygons pointing upwards
        {
            double PolygonArea = 0;
            var Sides = sides;
            // Fewer than three distinct points enclose no area, which also covers a polygon of one
            // arc segment.
            if (this.GetPoints.Count <= 2)
            {
                return 0;
            }
            // Shoelace sum over the _GetPoints ring with arcs taken as chords; n runs from 1 to
            // Sides, and n == Sides wraps to vertex 0. Example: (0,0), (1,0), (0,1) add 0 + 0.5 +
            // 0 = 0.5, positive for this counterclockwise order.
            for (int n = 1; n <= Sides; n++)
            {
                Point PointOfSegment = null; // start point of our segment
                if (n == Sides)
                {
                    PointOfSegment = this._GetPoints[0]; // if last vertex take point[0]
                }
                else
                {
                    PointOfSegment = this._GetPoints[n];
                }

                double y = PointOfSegment.y;
                double x = PointOfSegment.x;
                Point S = this._GetPoints[n - 1]; // start of previous segment

                PolygonArea += 0.5 * (S.x * y - x * S.y);

            }
            return PolygonArea;
        }

        /// <summary>
        /// Builds a new polygon from each segment's RotateSystem result; MaterialIndexProperty,
        /// Type and BackgroundMaterialIndexProperty carry over, and the remaining fields take their
        /// defaults.
        /// </summary>
        public Polygon RotateSystem(double angleInRad)
        {
            List<Segment> ListSegments = new List<Segment>();

            foreach (Segment SegmentInPolygon in Segments)
            {
                Segment RotatedSegments = SegmentInPolygon.RotateSystem(angleInRad);
                ListSegments.Add(RotatedSegments);
            }

            var poly = new Polygon(ListSegments, this.MaterialIndexProperty, this.Type);
            poly.BackgroundMaterialIndexProperty = this.BackgroundMaterialIndexProperty;
            return poly;
        }

        /// <summary>
        /// Same copying pattern as RotateSystem, using each segment's TranslateOrigin result.
        /// </summary>
        public Polygon TranslateOrigin(double _x, double _y)
        {
            List<Segment> ListSegments = new List<Segment>();

            foreach (Segment SegmentInPolygon in Segments)
            {
                Segment TranslatedSegment = SegmentInPolygon.TranslateOrigin(_x,_y);
                ListSegments.Add(TranslatedSegment);
            }

            var poly = new Polygon(ListSegments, this.MaterialIndexProperty, this.Type);
            poly.BackgroundMaterialIndexProperty = this.BackgroundMaterialIndexProperty;
            return poly;
        }

        /// <summary>
        /// Shifts in place by subtracting the offset. Each distinct point object is shifted once,
        /// even when several segments of this polygon share it.
        /// </summary>
        public void TranslateOrigin2(double _x, double _y)
        {
            List<Point> Moved = new List<Point>();
            foreach (Segment SegmentInPolygon in Segments)
            {
                ShiftOnce(SegmentInPolygon.P1, _x, _y, Moved);

                ShiftOnce(SegmentInPolygon.P2, _x, _y, Moved);

                // Arc centers move by the same offset, so an arc keeps its radius relative to its
                // endpoints.
                if(SegmentInPolygon.Type == SegmentType.CircleArc)
                {
                    ShiftOnce(SegmentInPolygon.ArcCenter, _x, _y, Moved);
                }
            }
        }

        private static void ShiftOnce(Point p, double _x, double _y, List<Point> Moved)
        {
            // Identity, not Point.Equals: a Point object shared by two segments moves once, while
            // two separate objects at the same coordinates each move. Example: shared B = (5, 5)
            // with offset (1, 2) ends at (4, 3); without this check it would end at (3, 1).
            if (Moved.Any(q => ReferenceEquals(q, p)))
            {
                return;
            }
            Moved.Add(p);
            p.x -= _x;
            p.y -= _y;
        }

        /// <summary>
        /// Equal when both are exactly Polygon, have the same side count and
        /// BackgroundMaterialIndexProperty, and each segment here is found in other by
        /// Segment.Equals. Segment order does not matter, and MaterialIndexProperty, Type and the
        /// flags are not compared.
        /// </summary>
        public override bool Equals(object obj)
        {
            if (obj != null && obj.GetType() == typeof(Polygon))
            {
                Polygon other = (Polygon)obj;
                if (other.sides != this.sides)
                {
                    return false;
                }

                if(this.BackgroundMaterialIndexProperty != other.BackgroundMaterialIndexProperty)
                {
                    return false;
                }

                foreach (Segment s in this.Segments)
                {
                    if (!other.Segments.Contains(s))
                    {
                        return false;
                    }
                }

                return true;
            }
            return false;
        }

        /// <summary>
        /// Like Equals but without the BackgroundMaterialIndexProperty check.
        /// </summary>
        public bool Equals_onlyGeometryCheck(object obj)
        {
            if (obj != null && obj.GetType() == typeof(Polygon))
            {
                Polygon other = (Polygon)obj;
                if (other.sides != this.sides)
                {
                    return false;
                }

                foreach (Segment s in this.Segments)
                {
                    if (!other.Segments.Contains(s))
                    {
                        return false;
                    }
                }

                return true;
            }
            return false;
        }

        /// <summary>
        /// Builds the new polygon from each segment's Clone and copies every field declared in this
        /// class.
        /// </summary>
        public Polygon Clone()
        {
            List<Segment> ListSegments = new List<Segment>();

            foreach (Segment SegmentInPolygon in Segments)
            {
                ListSegments.Add(SegmentInPolygon.Clone());
            }
            var poly = new Polygon(ListSegments, this.MaterialIndexProperty, this.Type);
            poly.BackgroundMaterialIndexProperty = this.BackgroundMaterialIndexProperty;
            poly.IsReinforcement = this.IsReinforcement;
            poly.KeepConstantDuringDesign = this.KeepConstantDuringDesign;
            poly.GrowFactor = this.GrowFactor;
            return poly;
        }
    }
}
