/*
 * Cuts a set of polygons into horizontal strips of type CurviLinearPolygon, after rotating them
 * into the frame of a given neutral-axis angle; a strip's left and right sides may be circle arcs.
 * Create resets the shared bounds and runs CreateFromOnePolygon for each polygon, either in
 * parallel or in a plain loop. It then merges the per-polygon results in input order. A polygon
 * with a full circle becomes whole discs directly. Any other shape goes through CalculateYPoints,
 * which collects the horizontal levels where strips must break and splits arcs in place, and then
 * through CreateBetween2YPoints, which builds the strips in each band between adjacent levels.
 * Each worker writes only its own slot of the temporary arrays and takes boundsLock to widen the
 * shared bounds.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;

namespace Geometry
{
    /// <summary>
    /// Callers fill Polygons, call Create, then read CLPolygons, PointsY and the bounds. The
    /// private temporary arrays and NeutralAxisAngle are set at the start of each Create call.
    /// </summary>
    public class CLPolygonsCreator
    {
        /// <summary>
        /// Input shapes. Polygon i-1 in this list is handled by worker i and owns slot i-1 in the
        /// temporary arrays.
        /// </summary>
        public List<Polygon> Polygons = new List<Polygon>();

        /// <summary>
        /// Combined bounds over all polygons after Create, merged from each polygon's padded box
        /// with Min and Max. Create first resets them to MaxValue and MinValue, so with no polygons
        /// minx stays double.MaxValue and maxx stays double.MinValue.
        /// </summary>
        public double minx;
        public double maxx;
        public double miny;
        public double maxy;
        /// <summary>
        /// Result of the last Create: every polygon's strips, concatenated in polygon order. Each
        /// call replaces it with a new list.
        /// </summary>
        public List<CurviLinearPolygon> CLPolygons;
        /// <summary>
        /// Horizontal levels from every polygon, appended by Create in polygon order. A polygon
        /// contributes either its list from CalculateYPoints, highest first, or, for a circle, its
        /// padded lower and upper y.
        /// </summary>
        public List<Point> PointsY = new List<Point>();
        /// <summary>
        /// One slot per polygon, at index i-1 for worker i. Each worker writes only its own slot,
        /// so parallel runs need no lock here.
        /// </summary>
        private List<CurviLinearPolygon>[] TempCLPolygons;
        /// <summary>
        /// Set by Create before any worker starts; every worker rotates its polygon by this angle.
        /// </summary>
        private double NeutralAxisAngle;
        /// <summary>
        /// Levels per polygon, with the same indexing and ownership as TempCLPolygons.
        /// </summary>
        private List<Point>[] TempPointsY;
        /// <summary>
        /// Guards minx, maxx, miny and maxy, which parallel workers widen concurrently.
        /// </summary>
        private readonly object boundsLock = new object();

        /// <summary>
        /// Returns the distinct levels of a rotated polygon, taken from its vertices and from the
        /// arc points reported by Tools.FindTangent, sorted from highest to lowest, and outputs a
        /// padded bounding box. It also changes rotated.Segments in place: an arc with a reported
        /// point strictly between its ends is replaced by two or three arcs that meet at those
        /// points.
        /// </summary>
        private List<Point> CalculateYPoints(Polygon rotated, 
            out double _minx, out double _maxx, out double _miny, out double _maxy)
        {
            // Bounds start inverted, so the first vertex sets each one; a polygon with no points
            // returns them unchanged.
            _miny = double.MaxValue;
            _maxy = double.MinValue;
            _minx = double.MaxValue;
            _maxx = double.MinValue;

            List<Point> YPointsTemp = new List<Point>();
            // Radius of the last circle arc in the segment list, or 0 when there is none. It is
            // used only to widen the padding below.
            double circleArcRadius = 0;

            foreach (Segment seg in rotated.Segments)
            {
                if (seg.Type == SegmentType.CircleArc)
                {
                    circleArcRadius = seg.Radius;
                }
            }

            foreach (Point p in rotated.GetPoints)
            {
                // Each vertex pads the box in every direction by three times its distance from the
                // origin plus three arc radii. Example: vertex (3,4) with no arcs has dist 5,
                // which gives x in [-12,18] and y in [-11,19]. CreateBetween2YPoints uses this box
                // for the ends of its horizontal lines.
                double dist = Math.Sqrt(p.x * p.x + p.y * p.y);
                _minx = Math.Min(_minx, p.x - 3 * dist - 3 * circleArcRadius);
                _maxx = Math.Max(_maxx, p.x + 3 * dist + 3 * circleArcRadius);
                _miny = Math.Min(_miny, p.y - 3 * dist - 3 * circleArcRadius);
                _maxy = Math.Max(_maxy, p.y + 3 * dist + 3 * circleArcRadius);

                // A polygon made of one full 360-degree arc contributes no vertex levels. Its
                // bounds are still widened, because that happens before this check.
                if (rotated.Segments.Count == 1)
                {
                    if (rotated.Segments[0].Type == SegmentType.CircleArc)
                    {
                        if (rotated.Segments[0].TotalAngle == 360)
                        {
                            continue;
                        }
                    }
                }

                // PointCordYComparer decides what counts as a duplicate. The first point found at
                // a level is kept and later ones are skipped.
                if (YPointsTemp.Contains(p, new PointCordYComparer()) == false)
                {
                    YPointsTemp.Add(p);
                }
            }

            // splittedSegments is a flat list of pieces. totalPartsOfEachSplitted holds 2 or 3 for
            // each entry of toBeSplittedSegments, in the same order, so the replacement loop can
            // walk the lists together.
            List<Segment> splittedSegments = new List<Segment>();
            List<Segment> toBeSplittedSegments = new List<Segment>();
            List<int> totalPartsOfEachSplitted = new List<int>();

            foreach (Segment seg in rotated.Segments)
            {
                if (seg.Type == SegmentType.CircleArc)
                {
                    Point tangentP1 = null;
                    double tangentAngleP1;
                    Point tangentP2 = null;
                    double tangentAngleP2;

                    // Returns up to two points on the arc, and either may be null. Every point it
                    // returns becomes a level.
                    Tools.FindTangent(false, 0, seg, out tangentP1, out tangentAngleP1,
                        out tangentP2, out tangentAngleP2);

                    if (tangentP1 != null)
                    {
                        if (YPointsTemp.Contains(tangentP1, new PointCordYComparer()) == false)
                        {
                            YPointsTemp.Add(tangentP1);
                        }
                    }

                    if (tangentP2 != null)
                    {
                        if (YPointsTemp.Contains(tangentP2, new PointCordYComparer()) == false)
                        {
                            YPointsTemp.Add(tangentP2);
                        }
                    }

                    // Full circles are not split. Only arcs below 360 degrees get the extra middle
                    // level and the split.
                    if (seg.TotalAngle < 360)
                    {
                        if (tangentP1 != null && tangentP2 != null)
                        {
                            // When both points exist, the average of their y is added as another
                            // level. Example: y values 5 and -3 add level 1. The x of 0 plays no
                            // part, because only y is compared and used.
                            Point mid = new Point(0, (tangentP1.y + tangentP2.y) / 2);
                            if (YPointsTemp.Contains(mid, new PointCordYComparer()) == false)
                            {
                                YPointsTemp.Add(mid);
                            }
                        }

                        if (tangentP1 != null && tangentP2 == null)
                        {
                            // A point equal to either end of the arc already bounds it, so only an
                            // interior point causes a split.
                            if (((tangentP1.Equals(seg.P1) == false) && (tangentP1.Equals(seg.P2) == false)))
                            {
                                //split seg
                                toBeSplittedSegments.Add(seg);
                                Segment subSeg1 = new Segment(
                                    seg.P1, tangentP1, SegmentType.CircleArc, seg.ArcCenter);
                                Segment subSeg2 = new Segment(
                                    tangentP1, seg.P2, SegmentType.CircleArc, seg.ArcCenter);
                                splittedSegments.Add(subSeg1);
                                splittedSegments.Add(subSeg2);
                                totalPartsOfEachSplitted.Add(2);
                            }
                        }
                        else if (tangentP1 == null && tangentP2 != null)
                        {
                            if (((tangentP2.Equals(seg.P1) == false) && (tangentP2.Equals(seg.P2) == false)))
                            {
                                //split seg
                                toBeSplittedSegments.Add(seg);
                                Segment subSeg1 = new Segment(
                                    seg.P1, tangentP2, SegmentType.CircleArc, seg.ArcCenter);
                                Segment subSeg2 = new Segment(
                                    tangentP2, seg.P2, SegmentType.CircleArc, seg.ArcCenter);
                                splittedSegments.Add(subSeg1);
                                splittedSegments.Add(subSeg2);
                                totalPartsOfEachSplitted.Add(2);
                            }
                        }
                        else if (tangentP1 != null && tangentP2 != null)
                        {

                            if ((((tangentP1.Equals(seg.P1) == false) && (tangentP1.Equals(seg.P2) == false)))
                                &&
                                    (((tangentP2.Equals(seg.P1) == false) && (tangentP2.Equals(seg.P2) == false))))
                            {
                                // Both points are interior. The one reached first when moving from
                                // P1 along the arc becomes the first cut, so the three pieces run
                                // P1, nearer point, farther point, P2.
                                double tangentAng_1 = seg.GetAngleAtPoint(tangentP1);
                                double seg1AngleT = seg.GetAngleFromP1ToPointAtTheta(tangentAng_1);
                                double tangentAng_2 = seg.GetAngleAtPoint(tangentP2);
                                double seg2AngleT = seg.GetAngleFromP1ToPointAtTheta(tangentAng_2);
                                if (seg1AngleT < seg2AngleT)
                                {
                                    //split seg
                                    toBeSplittedSegments.Add(seg);
                                    Segment subSeg1 = new Segment(
                                        seg.P1, tangentP1, SegmentType.CircleArc, seg.ArcCenter);
                                    Segment subSeg2 = new Segment(
                                        tangentP1, tangentP2, SegmentType.CircleArc, seg.ArcCenter);
                                    Segment subSeg3 = new Segment(
                                        tangentP2, seg.P2, SegmentType.CircleArc, seg.ArcCenter);
                                    splittedSegments.Add(subSeg1);
                                    splittedSegments.Add(subSeg2);
                                    splittedSegments.Add(subSeg3);
                                    totalPartsOfEachSplitted.Add(3);
                                }
                                else
                                {
                                    //split seg
                                    toBeSplittedSegments.Add(seg);
                                    Segment subSeg1 = new Segment(
                                        seg.P1, tangentP2, SegmentType.CircleArc, seg.ArcCenter);
                                    Segment subSeg2 = new Segment(
                                        tangentP2, tangentP1, SegmentType.CircleArc, seg.ArcCenter);
                                    Segment subSeg3 = new Segment(
                                        tangentP1, seg.P2, SegmentType.CircleArc, seg.ArcCenter);
                                    splittedSegments.Add(subSeg1);
                                    splittedSegments.Add(subSeg2);
                                    splittedSegments.Add(subSeg3);
                                    totalPartsOfEachSplitted.Add(3);
                                }
                            }
                            else
                            {
                                // Only one of the two points is interior: split at tangentP2 if it
                                // is interior, otherwise at tangentP1.
                                if (((tangentP2.Equals(seg.P1) == false) && (tangentP2.Equals(seg.P2) == false)))
                                {
                                    //split seg
                                    toBeSplittedSegments.Add(seg);
                                    Segment subSeg1 = new Segment(
                                        seg.P1, tangentP2, SegmentType.CircleArc, seg.ArcCenter);
                                    Segment subSeg2 = new Segment(
                                        tangentP2, seg.P2, SegmentType.CircleArc, seg.ArcCenter);
                                    splittedSegments.Add(subSeg1);
                                    splittedSegments.Add(subSeg2);
                                    totalPartsOfEachSplitted.Add(2);
                                }
                                else if (((tangentP1.Equals(seg.P1) == false) && (tangentP1.Equals(seg.P2) == false)))
                                {
                                    //split seg
                                    toBeSplittedSegments.Add(seg);
                                    Segment subSeg1 = new Segment(
                                        seg.P1, tangentP1, SegmentType.CircleArc, seg.ArcCenter);
                                    Segment subSeg2 = new Segment(
                                        tangentP1, seg.P2, SegmentType.CircleArc, seg.ArcCenter);
                                    splittedSegments.Add(subSeg1);
                                    splittedSegments.Add(subSeg2);
                                    totalPartsOfEachSplitted.Add(2);
                                }
                            }
                        }
                    }
                }
            }

            // splittedSegments is a flat list. pieceIndex walks through it, and
            // totalPartsOfEachSplitted says how many pieces belong to each replaced arc, in the
            // same order.
            int pieceIndex = 0;
            int splitIndex = 0;
            foreach (Segment seg in toBeSplittedSegments)
            {
                // IndexOf finds the original arc, which is removed. Its pieces are appended at the
                // end of the list, not at its old position, so the segment order changes for later
                // use of rotated.
                int segIndex = rotated.Segments.IndexOf(seg);
                if (segIndex >= 0)
                {
                    rotated.Segments.RemoveAt(segIndex);
                    // Takes as many pieces as were recorded for this arc, for example 3 for a
                    // double split.
                    for (int j = 1; j <= totalPartsOfEachSplitted[splitIndex]; j++)
                    {
                        rotated.Segments.Add(splittedSegments[pieceIndex]);
                        pieceIndex++;
                    }
                }
                splitIndex++;
            }

            // Sorted by y and then reversed, so index 0 is the highest level. CreateFromOnePolygon
            // relies on this when it treats the earlier entry of each pair as yHigher.
            YPointsTemp.Sort(PointCordYComparer.ComparePointsByYCordinate);
            YPointsTemp.Reverse();
            return YPointsTemp;

        }

        /// <summary>
        /// Rebuilds CLPolygons for the given angle. Worker indices run from 1 to n, hence the
        /// exclusive upper bound of iterations+1 passed to Parallel.For. The merge runs only after
        /// every worker is done, so results keep input order whether or not parallel is set.
        /// </summary>
        public void Create(double _NeutralAxisAngle, bool HandleReinforcementsAsPoints, bool parallel)
        {
            // Bounds restart inverted, so each polygon's box can only widen them.
            minx = double.MaxValue;
            maxx = double.MinValue;
            miny = double.MaxValue;
            maxy = double.MinValue;

            NeutralAxisAngle = _NeutralAxisAngle;

            int iterations = Polygons.Count;
            TempCLPolygons = new List<CurviLinearPolygon>[iterations];
            TempPointsY = new List<Point>[iterations];
            if (parallel)
            {
                // Parallel.For returns after all iterations finish. An exception thrown in a
                // worker surfaces here as an AggregateException.
                System.Threading.Tasks.Parallel.For(1, iterations + 1, CreateFromOnePolygon);
            }
            else
            {
                for (int i = 1; i < iterations + 1; i++)
                {
                    CreateFromOnePolygon(i);
                }
            }

            // The merge reads slot i-1 for polygon i, which matches the indexing the workers used.
            CLPolygons = new List<CurviLinearPolygon>();
            for (int i = 1; i <= iterations; i++)
            {
                foreach (CurviLinearPolygon m in TempCLPolygons[i - 1])
                {
                    // The flag is set on every strip of the polygon, background copies included.
                    // It is true only when the polygon is a reinforcement and the caller asked to
                    // handle reinforcements as points.
                    m.IsReinforcementAndHandleAsConcLoad = Polygons[i - 1].IsReinforcement & HandleReinforcementsAsPoints;
                }
                CLPolygons.AddRange(TempCLPolygons[i - 1]);
                PointsY.AddRange(TempPointsY[i - 1]);
            }
        }

        /// <summary>
        /// Worker for polygon i, 1-based. It rotates the polygon, then either emits a circle
        /// directly or computes levels and builds strips band by band, filling slot i-1 and
        /// widening the shared bounds.
        /// </summary>
        private void CreateFromOnePolygon(int i)
        {
            Polygon rotated = Polygons[i - 1].RotateSystem(NeutralAxisAngle);
            TempCLPolygons[i - 1] = new List<CurviLinearPolygon>();
            TempPointsY[i - 1] = new List<Point>();

            // Only DoubleArc polygons that contain a full 360-degree arc take the circle path.
            // Other DoubleArc polygons fall through to the general strip building.
            if (rotated.Type == PolygonType.DoubleArc)
            {
                bool ifCircle = false;
                foreach (Segment seg in rotated.Segments)
                {
                    if (seg.Type == SegmentType.CircleArc && seg.TotalAngle == 360)
                    {
                        ifCircle = true;
                        break;
                    }
                }

                if (ifCircle == true)
                {
                    // The smallest and largest arc radii give the inner and outer circle. A single
                    // circle is a full disc, so its inner radius is zero.
                    double innerRadius = double.MaxValue;
                    double outerRadius = double.MinValue;
                    Point circleArcCenter = null;

                    foreach (Segment seg in rotated.Segments)
                    {
                        if (seg.Type == SegmentType.CircleArc)
                        {
                            innerRadius = Math.Min(innerRadius, seg.Radius);
                            outerRadius = Math.Max(outerRadius, seg.Radius);
                            circleArcCenter = seg.ArcCenter;
                        }
                    }
                    // Example: radii 2 and 5 give inner 2 and outer 5. A single arc of radius 5
                    // gives inner and outer 5, so inner is reset to 0.
                    if (innerRadius == outerRadius) innerRadius = 0;

                    // The outer disc as one strip: both sides curve about the same center, and the
                    // coinciding lower corners sit at center.y - outerRadius while the coinciding
                    // upper corners sit at center.y + outerRadius.
                    CurviLinearPolygon cL = new CurviLinearPolygon();
                    cL.MaterialIndex = rotated.MaterialIndexProperty;
                    cL.LeftSideCurved = true;
                    cL.LeftArcCenter = circleArcCenter;
                    cL.RightSideCurved = true;
                    cL.RightArcCenter = circleArcCenter;
                    cL.Point1 = new Point(circleArcCenter.x, circleArcCenter.y - outerRadius);
                    cL.Point2 = new Point(circleArcCenter.x, circleArcCenter.y - outerRadius);
                    cL.Point3 = new Point(circleArcCenter.x, circleArcCenter.y + outerRadius);
                    cL.Point4 = new Point(circleArcCenter.x, circleArcCenter.y + outerRadius);
                    cL.CalculateD5D6();

                    // The inner disc, built the same way and marked IsBackground below. With
                    // innerRadius 0, all its corners sit at the center.
                    CurviLinearPolygon cL2 = new CurviLinearPolygon();
                    cL2.MaterialIndex = rotated.MaterialIndexProperty;
                    cL2.LeftSideCurved = true;
                    cL2.LeftArcCenter = circleArcCenter;
                    cL2.RightSideCurved = true;
                    cL2.RightArcCenter = circleArcCenter;
                    cL2.Point1 = new Point(circleArcCenter.x, circleArcCenter.y - innerRadius);
                    cL2.Point2 = new Point(circleArcCenter.x, circleArcCenter.y - innerRadius);
                    cL2.Point3 = new Point(circleArcCenter.x, circleArcCenter.y + innerRadius);
                    cL2.Point4 = new Point(circleArcCenter.x, circleArcCenter.y + innerRadius);
                    cL2.CalculateD5D6();

                    // Both discs are emitted only for a non-negative material index, the outer one
                    // with IsBackground false and the inner one with IsBackground true.
                    if (rotated.MaterialIndexProperty >= 0)
                    {
                        cL.MaterialIndex = rotated.MaterialIndexProperty;
                        cL.IsBackground = false;
                        cL2.MaterialIndex = rotated.MaterialIndexProperty;
                        cL2.IsBackground = true;
                        TempCLPolygons[i - 1].Add(cL);
                        TempCLPolygons[i - 1].Add(cL2);
                    }

                    // For a background material, copies of the two discs are emitted with the
                    // flags swapped: the outer copy is background and the inner copy is not.
                    // RightArcCenter is assigned, not cloned, so each copy shares that Point
                    // object with its source.
                    if (rotated.BackgroundMaterialIndexProperty > -1)
                    {
                        CurviLinearPolygon cL3 = new CurviLinearPolygon();
                        cL3.LeftArcCenter = cL.LeftArcCenter.Clone();
                        cL3.LeftSideCurved = cL.LeftSideCurved;
                        cL3.Point1 = cL.Point1.Clone();
                        cL3.Point2 = cL.Point2.Clone();
                        cL3.Point3 = cL.Point3.Clone();
                        cL3.Point4 = cL.Point4.Clone();
                        cL3.RightArcCenter = cL.RightArcCenter;
                        cL3.RightSideCurved = cL.RightSideCurved;
                        cL3.D5 = cL.D5;
                        cL3.D6 = cL.D6;
                        cL3.MaterialIndex = rotated.BackgroundMaterialIndexProperty;
                        cL3.IsBackground = true;

                        CurviLinearPolygon cL4 = new CurviLinearPolygon();
                        cL4.LeftArcCenter = cL2.LeftArcCenter.Clone();
                        cL4.LeftSideCurved = cL2.LeftSideCurved;
                        cL4.Point1 = cL2.Point1.Clone();
                        cL4.Point2 = cL2.Point2.Clone();
                        cL4.Point3 = cL2.Point3.Clone();
                        cL4.Point4 = cL2.Point4.Clone();
                        cL4.RightArcCenter = cL2.RightArcCenter;
                        cL4.RightSideCurved = cL2.RightSideCurved;
                        cL4.D5 = cL2.D5;
                        cL4.D6 = cL2.D6;
                        cL4.MaterialIndex = rotated.BackgroundMaterialIndexProperty;
                        cL4.IsBackground = false;
                        TempCLPolygons[i - 1].Add(cL3);
                        TempCLPolygons[i - 1].Add(cL4);
                    }

                    // The circle's box is padded by five outer radii from the center. Example:
                    // center (1,2) and outer radius 2 give x in [-9,11] and y in [-8,12].
                    double circleMaxx = circleArcCenter.x + 5*outerRadius;
                    double circleMinx = circleArcCenter.x - 5*outerRadius;

                    double circleMaxy = circleArcCenter.y + 5*outerRadius;
                    double circleMiny = circleArcCenter.y - 5*outerRadius;

                    // Only the padded lower and upper y are recorded as this circle's levels; no
                    // strips are built from them.
                    TempPointsY[i - 1].Add( new Point(0, circleMiny));
                    TempPointsY[i - 1].Add( new Point(0, circleMaxy));

                    lock (boundsLock)
                    {
                        minx = Math.Min(minx, circleMinx);
                        maxx = Math.Max(maxx, circleMaxx);
                        miny = Math.Min(miny, circleMiny);
                        maxy = Math.Max(maxy, circleMaxy);
                    }
                    // Returns early, so a circle never reaches CalculateYPoints or
                    // CreateBetween2YPoints.
                    return;
                }
            }


            // This call also splits arcs inside rotated.Segments, and the strip building below
            // intersects the split segments.
            List<Point> YPointsTemp = CalculateYPoints(rotated,
                        out double polyMinx, out double polyMaxx, out double polyMiny, out double polyMaxy);

            TempPointsY[i - 1] = YPointsTemp;
            lock (boundsLock)
            {
                minx = Math.Min(minx, polyMinx);
                maxx = Math.Max(maxx, polyMaxx);
                miny = Math.Min(miny, polyMiny);
                maxy = Math.Max(maxy, polyMaxy);
            }

            // Each pair of neighboring levels is one band: levels 10, 4 and -2 give bands (10,4)
            // and (4,-2). Fewer than two levels give no strips.
            for (int j = 2; j < YPointsTemp.Count + 1; j++)
            {
                double yHigher = YPointsTemp[j-2].y;
                double yLower = YPointsTemp[j-1].y;
                TempCLPolygons[i - 1].AddRange(CreateBetween2YPoints(
                    yHigher, yLower, rotated, polyMinx, polyMaxx, polyMiny, polyMaxy));
            }
            
        }

        /// <summary>
        /// Builds the strips in the band between levels yHigher and yLower. The band is cut where
        /// the polygon's edges cross its mid-height line.
        /// </summary>
        private List<CurviLinearPolygon> CreateBetween2YPoints(
            double yHigher, double yLower, Polygon rotated, double minx, double maxx, 
            double miny, double maxy)
        {
            List<CurviLinearPolygon> ListOfCur = new List<CurviLinearPolygon>();

            // Horizontal lines at the band's bottom, top and middle, each reaching 100*ZeroDist
            // past minx and maxx, so they span the whole padded box.
            Segment lowerLine = new Segment(
                new Point(minx - 100 * GeometricParameters.ZeroDist, yLower), 
                new Point(maxx + 100 * GeometricParameters.ZeroDist, yLower), SegmentType.Straight, null);
            
            Segment upperLine = new Segment(
                new Point(minx - 100 * GeometricParameters.ZeroDist, yHigher),
                new Point(maxx + 100 * GeometricParameters.ZeroDist, yHigher), SegmentType.Straight, null);

            List<Segment> intLines = new List<Segment>();
            List<Segment> intLinesNew = new List<Segment>();

            double middle = (yLower + yHigher) / 2;

            Segment centerline = new Segment(
                new Point(minx - 100 * GeometricParameters.ZeroDist, middle),
                new Point(maxx + 100 * GeometricParameters.ZeroDist, middle), SegmentType.Straight, null);

            // Crossings of the polygon with the middle line. The entry of intLinesNew at the same
            // index is treated as the segment crossed there, and the two lists are kept paired
            // from here on.
            List<Point> PointOfEach = rotated.GetIntersectionsWithStraightLine(centerline, out intLines, out intLinesNew);

            // Insertion sort by x that moves each point together with its segment, so PointOfEach
            // runs left to right. Points with equal x keep their order, because the inner scan
            // stops on <=.
            for (int j = 1; j < PointOfEach.Count; j++)
            {
                if (PointOfEach[j - 1].x > PointOfEach[j].x)
                {
                    Point p = PointOfEach[j];
                    Segment segg = intLinesNew[j].Clone();
                    int k = j - 1;
                    for (; k >= 0; k--)
                    {
                        if (PointOfEach[k].x <= p.x)
                        {
                            break;
                        }
                        PointOfEach[k + 1] = new Point(PointOfEach[k].x, PointOfEach[k].y);
                        intLinesNew[k + 1] = intLinesNew[k].Clone();
                    }
                    PointOfEach[k + 1] = new Point(p.x, p.y);
                    intLinesNew[k + 1] = segg.Clone();
                }
            }

            // Each pair of neighboring crossings bounds a candidate strip. The point halfway
            // between them on the middle line decides whether that gap is inside the polygon.
            // Example: crossings at x=0, 4, 6 and 10 give gaps tested at 2, 5 and 8.
            int counter = 0;
            Point pprev = null;
            foreach (Point p in PointOfEach)
            {
                if (counter > 0)
                {
                    Polygon pol = null;
                    Point middlex = new Point((PointOfEach[counter].x + pprev.x) / 2, (yLower + yHigher) / 2);
                    List<Polygon> polygoninside = new List<Polygon>();
                    if (rotated.PointInside(middlex))
                    {
                        polygoninside.Add(rotated);
                    }

                    int polygIndex = 0;
                    int polyg2Index = 0;

                    // Among the containing polygons, any that contains another is marked, so the
                    // innermost one is kept. Here the list holds at most rotated itself.
                    bool[] containsAnother = new bool[polygoninside.Count];

                    foreach (Polygon polyg in polygoninside)
                    {
                        polyg2Index = 0;
                        foreach (Polygon polyg2 in polygoninside)
                        {
                            if (polygIndex == polyg2Index)
                            {
                                polyg2Index += 1;
                                continue;
                            }
                            if (polyg.PolygonInsidePolygon(polyg2))
                            {
                                containsAnother[polyg2Index] = true;
                            }
                            polyg2Index += 1;
                        }
                        polygIndex += 1;
                    }

                    for (int m = 1; m <= polygoninside.Count; m++)
                    {
                        if (!containsAnother[m - 1])
                        {
                            pol = polygoninside[m - 1];
                            break;
                        }
                    }

                    if (pol != null)
                    {
                        // The corners come from intersecting the segment crossed on the left and
                        // the one crossed on the right with the band's lower and upper lines.
                        CurviLinearPolygon cL = new CurviLinearPolygon();
                        cL.IsBackground = false;

                        //if rounding errors exist
                        bool extra = false;
                        bool parallel, pointAtEnd;

                        Segment leftSeg = intLinesNew[counter - 1];
                        Segment rightSeg = intLinesNew[counter];

                        Point p1_1, p1_2;
                        // An arc may meet the line at two points. A single non-null result is used
                        // as is. With two, the one inside leftSeg's coordinate limits wins; if
                        // both or neither are inside, the one with the smaller distance from
                        // PointInSegmentCoordinateLimits wins. All four corners are chosen this
                        // way.
                        Tools.SegmentLineIntersection(leftSeg, lowerLine, out p1_1, out p1_2,
                            out parallel, false, false, false, out pointAtEnd);

                        Point p1 = null;

                        if (p1_1 != null && p1_2 == null)
                        {
                            p1 = p1_1;
                        }
                        else if (p1_1 == null && p1_2 != null)
                        {
                            p1 = p1_2;
                        }
                        else if (p1_1 != null && p1_2 != null)
                        {
                            bool inLimits1 = leftSeg.PointInSegmentCoordinateLimits(p1_1);
                            bool inLimits2 = leftSeg.PointInSegmentCoordinateLimits(p1_2);
                            if (inLimits1 && !inLimits2)
                            {
                                p1 = p1_1;
                            }
                            else if (inLimits2 && !inLimits1)
                            {
                                p1 = p1_2;
                            }
                            else
                            {
                                double dist1, dist2;
                                leftSeg.PointInSegmentCoordinateLimits(p1_1, out dist1);
                                leftSeg.PointInSegmentCoordinateLimits(p1_2, out dist2);
                                p1 = dist1 < dist2 ? p1_1 : p1_2;
                            }
                        }
                        // A missing corner sets extra, and the strip is then dropped instead of
                        // being built with a null corner.
                        if (p1 == null)
                        {
                            extra = true;
                        }
                        else
                        {
                            cL.Point1 = p1.Clone();
                        }

                        Point p2_1, p2_2;
                        Tools.SegmentLineIntersection(rightSeg, lowerLine, out p2_1, out p2_2,
                            out parallel, false, false, false, out pointAtEnd);

                        Point p2 = null;

                        if (p2_1 != null && p2_2 == null)
                        {
                            p2 = p2_1;
                        }
                        else if (p2_1 == null && p2_2 != null)
                        {
                            p2 = p2_2;
                        }
                        else if (p2_1 != null && p2_2 != null)
                        {
                            bool inLimits1 = rightSeg.PointInSegmentCoordinateLimits(p2_1);
                            bool inLimits2 = rightSeg.PointInSegmentCoordinateLimits(p2_2);
                            if (inLimits1 && !inLimits2)
                            {
                                p2 = p2_1;
                            }
                            else if (inLimits2 && !inLimits1)
                            {
                                p2 = p2_2;
                            }
                            else
                            {
                                double dist1, dist2;
                                rightSeg.PointInSegmentCoordinateLimits(p2_1, out dist1);
                                rightSeg.PointInSegmentCoordinateLimits(p2_2, out dist2);
                                p2 = dist1 < dist2 ? p2_1 : p2_2;
                            }
                        }
                        if (p2 == null)
                        {
                            extra = true;
                        }
                        else
                        {
                            cL.Point2 = p2.Clone();
                        }

                        // Corners go counter-clockwise from the lower level: 1 lower-left, 2
                        // lower-right, 3 upper-right, 4 upper-left.
                        Point p3_1, p3_2;
                        Tools.SegmentLineIntersection(rightSeg, upperLine, out p3_1, out p3_2,
                            out parallel, false, false, false, out pointAtEnd);

                        Point p3 = null;

                        if (p3_1 != null && p3_2 == null)
                        {
                            p3 = p3_1;
                        }
                        else if (p3_1 == null && p3_2 != null)
                        {
                            p3 = p3_2;
                        }
                        else if (p3_1 != null && p3_2 != null)
                        {
                            bool inLimits1 = rightSeg.PointInSegmentCoordinateLimits(p3_1);
                            bool inLimits2 = rightSeg.PointInSegmentCoordinateLimits(p3_2);
                            if (inLimits1 && !inLimits2)
                            {
                                p3 = p3_1;
                            }
                            else if (inLimits2 && !inLimits1)
                            {
                                p3 = p3_2;
                            }
                            else
                            {
                                double dist1, dist2;
                                rightSeg.PointInSegmentCoordinateLimits(p3_1, out dist1);
                                rightSeg.PointInSegmentCoordinateLimits(p3_2, out dist2);
                                p3 = dist1 < dist2 ? p3_1 : p3_2;
                            }
                        }
                        if (p3 == null)
                        {
                            extra = true;
                        }
                        else
                        {
                            cL.Point3 = p3.Clone();
                        }

                        Point p4_1, p4_2;
                        Tools.SegmentLineIntersection(leftSeg, upperLine, out p4_1, out p4_2,
                            out parallel, false, false, false, out pointAtEnd);

                        Point p4 = null;

                        if (p4_1 != null && p4_2 == null)
                        {
                            p4 = p4_1;
                        }
                        else if (p4_1 == null && p4_2 != null)
                        {
                            p4 = p4_2;
                        }
                        else if (p4_1 != null && p4_2 != null)
                        {
                            bool inLimits1 = leftSeg.PointInSegmentCoordinateLimits(p4_1);
                            bool inLimits2 = leftSeg.PointInSegmentCoordinateLimits(p4_2);
                            if (inLimits1 && !inLimits2)
                            {
                                p4 = p4_1;
                            }
                            else if (inLimits2 && !inLimits1)
                            {
                                p4 = p4_2;
                            }
                            else
                            {
                                double dist1, dist2;
                                leftSeg.PointInSegmentCoordinateLimits(p4_1, out dist1);
                                leftSeg.PointInSegmentCoordinateLimits(p4_2, out dist2);
                                p4 = dist1 < dist2 ? p4_1 : p4_2;
                            }
                        }
                        if (p4 == null)
                        {
                            extra = true;
                        }
                        else
                        {
                            cL.Point4 = p4.Clone();
                        }

                        // y1 becomes the strip's lower y and y2 its upper y. These starting values
                        // are never compared, because the comparison below runs only when extra is
                        // false.
                        double y2 = 1;
                        double y1 = 0;
                        

                        if ((p1 == null && p2 == null) || (p3 == null && p4 == null))
                        {
                            extra = true;
                        }
                        else
                        {
                            if (p1 == null)
                            {
                                y1 = p2.y;
                            }
                            else
                            {
                                y1 = p1.y;
                            }

                            if (p3 == null)
                            {
                                y2 = p4.y;
                            }
                            else
                            {
                                y2 = p3.y;
                            }
                        }

                        if (extra == false)
                        {
                            // A band of zero height, where the lower and upper corners share the
                            // same y, produces no strip.
                            if ((y1 == y2) == false)
                            {
                                // Two straight sides whose corners share x at both levels make a
                                // zero-width strip, which is not emitted.
                                if ((p1.x == p2.x) && (p3.x == p4.x) &&
                                        (intLinesNew[counter - 1].Type == SegmentType.Straight) &&
                                        (intLinesNew[counter].Type == SegmentType.Straight))
                                {

                                }
                                else
                                {
                                    // A side is curved exactly when its crossed segment is a
                                    // circle arc, and that segment's ArcCenter is copied with it.
                                    // CalculateD5D6 runs only after all corners and sides are set.
                                    cL.MaterialIndex = pol.MaterialIndexProperty;                                   
                                    cL.LeftSideCurved = intLinesNew[counter - 1].Type == SegmentType.CircleArc;
                                    cL.LeftArcCenter = intLinesNew[counter - 1].ArcCenter;
                                    cL.RightSideCurved = intLinesNew[counter].Type == SegmentType.CircleArc;
                                    cL.RightArcCenter = intLinesNew[counter].ArcCenter;
                                    cL.CalculateD5D6();

                                    // A strip with a negative material index is not emitted, but
                                    // it still serves as the template for the background copy
                                    // below.
                                    if (pol.MaterialIndexProperty >= 0)
                                    {
                                        ListOfCur.Add(cL);
                                    }

                                    // The background copy takes the same corners, arcs, D5 and D6,
                                    // with the polygon's background material and IsBackground
                                    // true. Arc centers are cloned only when they are present.
                                    if (rotated.BackgroundMaterialIndexProperty > -1)
                                    {
                                        CurviLinearPolygon cL3 = new CurviLinearPolygon();
                                        cL3.Point1 = cL.Point1.Clone();
                                        cL3.Point2 = cL.Point2.Clone();
                                        cL3.Point3 = cL.Point3.Clone();
                                        cL3.Point4 = cL.Point4.Clone();
                                        cL3.MaterialIndex = rotated.BackgroundMaterialIndexProperty;
                                        cL3.MaterialSegmentIndex = cL.MaterialSegmentIndex;
                                        cL3.IsBackground = true;
                                        if (cL.LeftArcCenter != null)
                                        {
                                            cL3.LeftArcCenter = cL.LeftArcCenter.Clone();
                                        }
                                        if (cL.RightArcCenter != null)
                                        {
                                            cL3.RightArcCenter = cL.RightArcCenter.Clone();
                                        }
                                        cL3.D5 = cL.D5;
                                        cL3.D6 = cL.D6;
                                        cL3.LeftSideCurved = cL.LeftSideCurved;
                                        cL3.RightSideCurved = cL.RightSideCurved;
                                        ListOfCur.Add(cL3);
                                    }
                                }
                            }
                        }
                    }
                }

                // pprev keeps the current crossing for the next gap, and counter is the index of
                // the crossing being visited.
                pprev = PointOfEach[counter];
                counter++;
            }
        
            return ListOfCur;

        }
    }
}
