/*
 * Cuts a set of polygons, whose edges are straight segments or circular arcs, into horizontal
 * bands after rotating them, and emits one CurviLinearPolygon per filled gap in each band. Create
 * first calls CalculateYPoints, which rotates every input polygon, builds a padded extent, splits
 * arcs at the points Tools.FindTangent reports and collects the cut heights in PointsY. Each pair
 * of neighbouring heights forms a band, and the bands are handled in parallel by
 * CreateBetween2YPoints. It crosses the band's mid line with every rotated polygon, sorts the
 * crossings by x and, for each gap between two crossings, picks a containing polygon and cuts the
 * two crossed edges with the band's lower and upper lines to get four corners. CurviLinearPolygon
 * stores those corners, the side arc centres and the D5/D6 side flags, and Segment supplies
 * straight and arc geometry using the tolerances in GeometricParameters.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;

namespace Geometry
{
    /// <summary>
    /// Holds the input Polygons and, after Create, the rotated polygons, the cut heights, the
    /// padded extent and the resulting CLPolygons. Create must run before the derived fields are
    /// read, and each call rebuilds them for the new angle.
    /// </summary>
    public class CLPolygonsCreatorHoles
    {
        /// <summary>
        /// These are the input polygons in the unrotated frame. CalculateYPoints only reads this
        /// list and does all later work on what RotateSystem returns for each entry.
        /// </summary>
        public List<Polygon> Polygons = new List<Polygon>();
        /// <summary>
        /// The rotated polygons, rebuilt by every CalculateYPoints call. Their arcs are split in
        /// place there, and CreateBetween2YPoints reads them for crossings, containment and
        /// material.
        /// </summary>
        public List<Polygon> PolygonRotatedSystem;
        public List<CurviLinearPolygon> CLPolygons;
        /// <summary>
        /// The cut heights, with one point kept per height under PointCordYComparer, stored in the
        /// reverse of ComparePointsByYCordinate order. CreateBetween2YPoints reads only the y of
        /// each entry.
        /// </summary>
        public List<Point> PointsY;
        /// <summary>
        /// These are the padded extent of the rotated polygons. minx and maxx fix the length of
        /// every horizontal cut line in CreateBetween2YPoints.
        /// </summary>
        public double miny;
        public double maxy;
        public double minx;
        public double maxx;

        /// <summary>
        /// Holds one result list per band, indexed by the upper PointsY index of the band (j - 2
        /// for parallel index j). Because of this indexing, no two parallel iterations add to the
        /// same list.
        /// </summary>
        private List<CurviLinearPolygon>[] TempCLPolygons;

        /// <summary>
        /// Fills PolygonRotatedSystem, PointsY and the extent fields for the given angle. It also
        /// splits arcs of the rotated polygons so that every point Tools.FindTangent returns
        /// strictly inside an arc becomes an arc end. Create depends on this running first.
        /// </summary>
        private void CalculateYPoints(double NeutralAxisAngle)
        {
            // Each bound starts from the opposite extreme, so the first point processed sets it.
            miny = double.MaxValue;
            maxy = double.MinValue;
            minx = double.MaxValue;
            maxx = double.MinValue;

            PolygonRotatedSystem = new List<Polygon>();
            PointsY = new List<Point>();

            foreach (var entry in this.Polygons)
            {
                // R is the largest arc radius in this polygon, where Radius is measured from an
                // arc's P1 to its centre. A polygon with no arcs keeps R = 0.
                double R = 0;
                foreach (var item in entry.Segments)
                {
                    if (item.Type == SegmentType.CircleArc)
                    {
                        R = Math.Max(R, item.Radius);
                    }
                }
                var rotated = entry.RotateSystem(NeutralAxisAngle);
                PolygonRotatedSystem.Add(rotated);
                foreach (var p in rotated.GetPoints)
                {
                    // Each bound is pushed out by the point's distance from the origin plus five
                    // times R. For example, p = (3, 4) with R = 0 gives dr = 5 and the candidates
                    // minx -2, maxx 8, miny -1 and maxy 9.
                    var dr = Math.Sqrt(p.x * p.x + p.y * p.y);
                    minx = Math.Min(minx, p.x - dr - 5 * R);
                    maxx = Math.Max(maxx, p.x + dr + 5 * R);
                    miny = Math.Min(miny, p.y - dr - 5 * R);
                    maxy = Math.Max(maxy, p.y + dr + 5 * R);
                    // Each vertex height is added once: a point that PointCordYComparer treats as
                    // equal to one already listed is skipped.
                    if (!PointsY.Contains(p, new PointCordYComparer()))
                    {
                        PointsY.Add(p);
                    }
                }
            }

            // This second pass adds arc heights and splits arcs at the returned points. As a
            // result, the cut lines at those heights later meet arc ends rather than arc
            // interiors.
            foreach (var pol in this.PolygonRotatedSystem)
            {
                // NewPolSegs collects the pieces of all split arcs of this polygon, in the order
                // the arcs are met. toBeAddedNum records how many pieces (2 or 3) belong to each
                // entry of ToBeRemoved.
                var NewPolSegs = new List<Segment>();
                var ToBeRemoved = new List<Segment>();
                var toBeAddedNum = new List<int>();
                foreach (var seg in pol.Segments)
                {
                    if (seg.Type == SegmentType.CircleArc)
                    {
                        Point p1l;
                        Point p2l;
                        double theta1;
                        double theta2;
                        // Tools.FindTangent may return null for either point. Each non-null result
                        // contributes its height, and the null checks below decide how the arc is
                        // split.
                        Tools.FindTangent(false, 0, seg, out p1l, out theta1, out p2l, out theta2);
                        if (p1l != null && !PointsY.Contains(p1l, new PointCordYComparer()))
                        {
                            PointsY.Add(p1l);
                        }
                        if (p2l != null && !PointsY.Contains(p2l, new PointCordYComparer()))
                        {
                            PointsY.Add(p2l);
                        }
                        if (p1l != null && p2l != null)
                        {
                            // With two points, the height halfway between them is also added as a
                            // cut. Its x is set to 0 because only y is read from PointsY.
                            var mid = new Point(0, (p1l.y + p2l.y) / 2);
                            if (!PointsY.Contains(mid, new PointCordYComparer()))
                            {
                                PointsY.Add(mid);
                            }
                        }
                        // With one point, the arc is split in two at that point unless it
                        // coincides with an arc end. If it does coincide, the arc is kept
                        // unchanged.
                        if (p1l != null && p2l == null)
                        {
                            if (!p1l.Equals(seg.P1) && !p1l.Equals(seg.P2))
                            {
                                ToBeRemoved.Add(seg);
                                var seg1 = new Segment(seg.P1, p1l, SegmentType.CircleArc, seg.ArcCenter);
                                var seg2 = new Segment(p1l, seg.P2, SegmentType.CircleArc, seg.ArcCenter);
                                NewPolSegs.Add(seg1);
                                NewPolSegs.Add(seg2);
                                toBeAddedNum.Add(2);
                            }
                        }
                        else if (p1l == null && p2l != null)
                        {
                            if (!p2l.Equals(seg.P1) && !p2l.Equals(seg.P2))
                            {
                                ToBeRemoved.Add(seg);
                                var seg1 = new Segment(seg.P1, p2l, SegmentType.CircleArc, seg.ArcCenter);
                                var seg2 = new Segment(p2l, seg.P2, SegmentType.CircleArc, seg.ArcCenter);
                                NewPolSegs.Add(seg1);
                                NewPolSegs.Add(seg2);
                                toBeAddedNum.Add(2);
                            }
                        }
                        else if (p1l != null && p2l != null)
                        {
                            // When both points lie strictly inside the arc, the arc gives three
                            // pieces. The pieces are ordered by their counterclockwise sweep from
                            // P1, so they run P1, nearer point, farther point, P2. For example,
                            // sweeps of 40 and 110 degrees put p1l first.
                            if (!p1l.Equals(seg.P1) && !p1l.Equals(seg.P2) && !p2l.Equals(seg.P1) && !p2l.Equals(seg.P2))
                            {
                                var theta = seg.GetAngleAtPoint(p1l);
                                var totalangle1 = seg.GetAngleFromP1ToPointAtTheta(theta);

                                var theta_2 = seg.GetAngleAtPoint(p2l);
                                var totalangle2 = seg.GetAngleFromP1ToPointAtTheta(theta_2);
                                if (totalangle1 < totalangle2)
                                {
                                    ToBeRemoved.Add(seg);
                                    var newseg1 = new Segment(seg.P1, p1l, SegmentType.CircleArc, seg.ArcCenter);
                                    var newseg2 = new Segment(p1l, p2l, SegmentType.CircleArc, seg.ArcCenter);
                                    var newseg3 = new Segment(p2l, seg.P2, SegmentType.CircleArc, seg.ArcCenter);
                                    NewPolSegs.Add(newseg1);
                                    NewPolSegs.Add(newseg2);
                                    NewPolSegs.Add(newseg3);
                                    toBeAddedNum.Add(3);
                                }
                                else
                                {
                                    ToBeRemoved.Add(seg);
                                    var newseg1 = new Segment(seg.P1, p2l, SegmentType.CircleArc, seg.ArcCenter);
                                    var newseg2 = new Segment(p2l, p1l, SegmentType.CircleArc, seg.ArcCenter);
                                    var newseg3 = new Segment(p1l, seg.P2, SegmentType.CircleArc, seg.ArcCenter);
                                    NewPolSegs.Add(newseg1);
                                    NewPolSegs.Add(newseg2);
                                    NewPolSegs.Add(newseg3);
                                    toBeAddedNum.Add(3);
                                }
                            }
                            else if (!p2l.Equals(seg.P1) && !p2l.Equals(seg.P2))
                            {
                                ToBeRemoved.Add(seg);
                                var seg1 = new Segment(seg.P1, p2l, SegmentType.CircleArc, seg.ArcCenter);
                                var seg2 = new Segment(p2l, seg.P2, SegmentType.CircleArc, seg.ArcCenter);
                                NewPolSegs.Add(seg1);
                                NewPolSegs.Add(seg2);
                                toBeAddedNum.Add(2);
                            }
                            else if (!p1l.Equals(seg.P1) && !p1l.Equals(seg.P2))
                            {
                                ToBeRemoved.Add(seg);
                                var seg1 = new Segment(seg.P1, p1l, SegmentType.CircleArc, seg.ArcCenter);
                                var seg2 = new Segment(p1l, seg.P2, SegmentType.CircleArc, seg.ArcCenter);
                                NewPolSegs.Add(seg1);
                                NewPolSegs.Add(seg2);
                                toBeAddedNum.Add(2);
                            }
                        }
                    }
                }
                // count is the running position in NewPolSegs, shared across all replacements.
                int count = 0;
                // countout indexes toBeAddedNum in step with ToBeRemoved, so
                // toBeAddedNum[countout] is the piece count of the arc being replaced.
                int countout = 0;
                // The replacement runs after the scan because pol.Segments cannot be changed while
                // the foreach above enumerates it. Each original arc is removed, and its pieces
                // are appended to the end of the list rather than put at its old index.
                foreach (var item in ToBeRemoved)
                {
                    // IndexOf goes through Segment.Equals. That method matches equal end points in
                    // either direction and, for arcs, also requires the same centre and radius.
                    int ind = pol.Segments.IndexOf(item);
                    if (ind >= 0)
                    {
                        pol.Segments.RemoveAt(ind);
                        for (int i = 1; i <= toBeAddedNum[countout]; i++)
                        {
                            pol.Segments.Add(NewPolSegs[count]);
                            count++;
                        }
                    }
                    countout++;
                }
            }

            // Sorting by ComparePointsByYCordinate and then reversing produces the order
            // CreateBetween2YPoints expects. It reads PointsY[j - 2] as y_higher and PointsY[j -
            // 1] as y_lower.
            PointsY.Sort(PointCordYComparer.ComparePointsByYCordinate);
            PointsY.Reverse();
        }

        /// <summary>
        /// Runs the whole cut for one angle: CalculateYPoints, then one CreateBetween2YPoints call
        /// per band in parallel, then a sequential merge. With no cut heights it returns before
        /// touching CLPolygons, which keeps whatever an earlier call left (null before the first
        /// call). With exactly one height there are no bands, and CLPolygons ends empty.
        /// </summary>
        public void Create(double NeutralAxisAngle)
        {
            CalculateYPoints(NeutralAxisAngle);
            if (PointsY.Count == 0)
            {
                return;
            }

            CLPolygons = new List<CurviLinearPolygon>();
            // n cut heights make n - 1 bands. For example, heights 10, 6 and 2 give the band 6..10
            // in list 0 and the band 2..6 in list 1.
            TempCLPolygons = new List<CurviLinearPolygon>[PointsY.Count - 1];
            for (int j = 1; j <= PointsY.Count - 1; j++)
            {
                TempCLPolygons[j - 1] = new List<CurviLinearPolygon>();
            }

            // The upper bound of Parallel.For is exclusive, so j runs from 2 to PointsY.Count, one
            // call per band. The iterations only read the shared fields themselves, and each adds
            // only to TempCLPolygons[j - 2].
            Parallel.For(2, PointsY.Count + 1, CreateBetween2YPoints);

            // The bands are concatenated in index order, so CLPolygons follows PointsY order band
            // by band no matter which parallel call finished first. Within a band, pieces follow
            // the sorted crossing order.
            CLPolygons = new List<CurviLinearPolygon>();
            for (int j = 1; j <= PointsY.Count - 1; j++)
            {
                CLPolygons.AddRange(TempCLPolygons[j - 1]);
            }
        }

        /// <summary>
        /// Builds the pieces of the band between PointsY[j - 2] and PointsY[j - 1]. j starts at 2
        /// so that both indices are valid.
        /// </summary>
        private void CreateBetween2YPoints(int j)
        {
            double y_higher = PointsY[j - 2].y;
            double y_lower = PointsY[j - 1].y;
            // Both cut lines overshoot the bounding box by 100 ZeroDist so edges touching its
            // extent still intersect.
            Segment lowerLine = new Segment(new Point(minx - 100 * GeometricParameters.ZeroDist, y_lower),
                                        new Point(maxx + 100 * GeometricParameters.ZeroDist, y_lower),
                                        SegmentType.Straight, null);
            Segment upperLine = new Segment(new Point(minx - 100 * GeometricParameters.ZeroDist, y_higher),
                                            new Point(maxx + 100 * GeometricParameters.ZeroDist, y_higher),
                                            SegmentType.Straight, null);

            var currentSeglist = new List<Segment>();
            var SegIntersectlist = new List<Segment>();
            // Crossings are taken on the mid line halfway between the two cut heights, so they
            // fall inside the band rather than on a cut height.
            double midy = (y_lower + y_higher) / 2;
            Segment line = new Segment(new Point(minx - 100 * GeometricParameters.ZeroDist, midy),
                                    new Point(maxx + 100 * GeometricParameters.ZeroDist, midy),
                                    SegmentType.Straight, null);
            var PointXs = new List<Point>();

            foreach (var pol in this.PolygonRotatedSystem)
            {
                var SegIntersectlist2 = new List<Segment>();
                // Each crossing point is paired by index with the crossed segment in
                // SegIntersectlist. The sort and the gap loop below rely on the two lists having
                // the same length and staying in step.
                var intersections = pol.GetIntersectionsWithStraightLine(line, out currentSeglist, out SegIntersectlist2);
                PointXs.AddRange(intersections);
                SegIntersectlist.AddRange(SegIntersectlist2);
            }

            // This is an insertion sort by x that moves the matching segment along with each
            // point, and an already ordered pair is skipped. For example, x values 5, 2, 7 become
            // 2, 5, 7, with the first two segments swapped alongside.
            int N = PointXs.Count;
            for (int k = 1; k < N; k++)
            {
                if (PointXs[k - 1].x <= PointXs[k].x)
                {
                    continue;
                }
                var key = PointXs[k];
                var key2 = SegIntersectlist[k].Clone();
                int i;
                for (i = k - 1; i >= 0; i--)
                {
                    if (PointXs[i].x <= key.x)
                    {
                        break;
                    }
                    PointXs[i + 1] = new Point(PointXs[i].x, PointXs[i].y);
                    SegIntersectlist[i + 1] = SegIntersectlist[i].Clone();
                }
                PointXs[i + 1] = new Point(key.x, key.y);
                SegIntersectlist[i + 1] = key2.Clone();
            }

            // Walks the sorted crossings. Each gap between crossing counter - 1 (held in X) and
            // crossing counter is a candidate piece. Its left side is SegIntersectlist[counter -
            // 1] and its right side is SegIntersectlist[counter].
            int counter = 0;
            Point X = null;
            foreach (var item in PointXs)
            {
                if (counter > 0)
                {
                    Polygon locatedIn = null;
                    // The material of a gap is decided at its midpoint on the mid line, tested
                    // against every rotated polygon.
                    var pointInside = new Point((PointXs[counter].x + X.x) / 2, (y_lower + y_higher) / 2);
                    var includingPols = new List<Polygon>();
                    foreach (var item0 in PolygonRotatedSystem)
                    {
                        if (item0.PointInside(pointInside))
                        {
                            includingPols.Add(item0);
                        }
                    }
                    // containsAnother[k1] is set when some other polygon pol1 in the list gives
                    // pol1.PolygonInsidePolygon(pol2) for pol2 at index k1. The first polygon
                    // never marked this way is taken, and if every one is marked, no piece is
                    // made.
                    int k = 0;
                    int k1 = 0;
                    var containsAnother = new bool[includingPols.Count];
                    foreach (var pol1 in includingPols)
                    {
                        k1 = 0;
                        foreach (var pol2 in includingPols)
                        {
                            if (k == k1)
                            {
                                k1++;
                                continue;
                            }
                            if (pol1.PolygonInsidePolygon(pol2))
                            {
                                containsAnother[k1] = true;
                            }
                            k1++;
                        }
                        k++;
                    }
                    for (int i = 1; i <= includingPols.Count; i++)
                    {
                        if (!containsAnother[i - 1])
                        {
                            locatedIn = includingPols[i - 1];
                            break;
                        }
                    }
                    // If the chosen polygon has a negative MaterialIndexProperty, the gap produces
                    // no piece, the same as when no polygon is found.
                    if (locatedIn != null)
                    {
                        if (locatedIn.MaterialIndexProperty < 0)
                        {
                            locatedIn = null;
                        }
                    }

                    if (locatedIn != null)
                    {
                        // Corners are stored as Point1 lower-left, Point2 lower-right, Point3
                        // upper-right and Point4 upper-left, from the left and right crossed
                        // segments cut with lowerLine and upperLine. A missing corner leaves its
                        // Point null and clears BorderPolygonFlag.
                        CurviLinearPolygon ClPol = new CurviLinearPolygon();
                        Point pp11 = null;
                        Point pp12 = null;
                        bool para, border;

                        bool BorderPolygonFlag = true;
                        Point lowerLeft = null;

                        // An arc can meet a cut line twice. A single result is used as is. With
                        // two, the one inside the segment's limits wins, and if both or neither
                        // are inside, the out-d overload picks the smaller d. For example, two arc
                        // points inside with d = -10 and d = -4 give the first, which is the one
                        // farther from the arc ends.
                        Tools.SegmentLineIntersection(SegIntersectlist[counter - 1], lowerLine, out pp11, out pp12, out para, false, false, true, out border);
                        if (pp11 != null && pp12 == null)
                        {
                            lowerLeft = pp11;
                        }
                        else if (pp11 == null && pp12 != null)
                        {
                            lowerLeft = pp12;
                        }
                        else if (pp11 != null && pp12 != null)
                        {
                            var c11 = SegIntersectlist[counter - 1].PointInSegmentCoordinateLimits(pp11);
                            var c12 = SegIntersectlist[counter - 1].PointInSegmentCoordinateLimits(pp12);

                            if (c11 && !c12)
                                lowerLeft = pp11;
                            else if (c12 && !c11)
                                lowerLeft = pp12;
                            else
                            {
                                SegIntersectlist[counter - 1].PointInSegmentCoordinateLimits(pp11, out double ssa);
                                SegIntersectlist[counter - 1].PointInSegmentCoordinateLimits(pp12, out double ssb);
                                if (ssa < ssb)
                                    lowerLeft = pp11;
                                else
                                    lowerLeft = pp12;
                            }
                        }                            

                        if (lowerLeft == null)
                        {
                            BorderPolygonFlag = false;
                        }
                        else
                        {
                            ClPol.Point1 = lowerLeft.Clone();
                        }

                        Point lowerRight = null;
                        // The same selection, for the right side against the lower line, gives
                        // Point2.
                        Tools.SegmentLineIntersection(SegIntersectlist[counter], lowerLine, out pp11, out pp12, out para, false, false, true, out border);
                        if (pp11 != null && pp12 == null)
                        {
                            lowerRight = pp11;
                        }
                        else if (pp11 == null && pp12 != null)
                        {
                            lowerRight = pp12;
                        }
                        else if (pp11 != null && pp12 != null)
                        {
                            var c11 = SegIntersectlist[counter].PointInSegmentCoordinateLimits(pp11);
                            var c12 = SegIntersectlist[counter].PointInSegmentCoordinateLimits(pp12);

                            if (c11 && !c12)
                                lowerRight = pp11;
                            else if (c12 && !c11)
                                lowerRight = pp12;
                            else
                            {
                                SegIntersectlist[counter].PointInSegmentCoordinateLimits(pp11, out double ssa);
                                SegIntersectlist[counter].PointInSegmentCoordinateLimits(pp12, out double ssb);
                                if (ssa < ssb)
                                    lowerRight = pp11;
                                else
                                    lowerRight = pp12;
                            }
                        }

                        if (lowerRight == null)
                        {
                            BorderPolygonFlag = false;
                        }
                        else
                        {
                            ClPol.Point2 = lowerRight.Clone();
                        }

                        Point upperRight = null;
                        // The same selection, for the right side against the upper line, gives
                        // Point3.
                        Tools.SegmentLineIntersection(SegIntersectlist[counter], upperLine, out pp11, out pp12, out para, false, false, true, out border);
                        if (pp11 != null && pp12 == null)
                        {
                            upperRight = pp11;
                        }
                        else if (pp11 == null && pp12 != null)
                        {
                            upperRight = pp12;
                        }
                        else if (pp11 != null && pp12 != null)
                        {
                            var c11 = SegIntersectlist[counter].PointInSegmentCoordinateLimits(pp11);
                            var c12 = SegIntersectlist[counter].PointInSegmentCoordinateLimits(pp12);

                            if (c11 && !c12)
                                upperRight = pp11;
                            else if (c12 && !c11)
                                upperRight = pp12;
                            else
                            {
                                SegIntersectlist[counter].PointInSegmentCoordinateLimits(pp11, out double ssa);
                                SegIntersectlist[counter].PointInSegmentCoordinateLimits(pp12, out double ssb);
                                if (ssa < ssb)
                                    upperRight = pp11;
                                else
                                    upperRight = pp12;
                            }
                        }

                        if (upperRight == null)
                        {
                            BorderPolygonFlag = false;
                        }
                        else
                        {
                            ClPol.Point3 = upperRight.Clone();
                        }

                        Point upperLeft = null;
                        // The same selection, for the left side against the upper line, gives
                        // Point4.
                        Tools.SegmentLineIntersection(SegIntersectlist[counter - 1], upperLine, out pp11, out pp12, out para, false, false, true, out border);
                        if (pp11 != null && pp12 == null)
                        {
                            upperLeft = pp11;
                        }
                        else if (pp11 == null && pp12 != null)
                        {
                            upperLeft = pp12;
                        }
                        else if (pp11 != null && pp12 != null)
                        {
                            var c11 = SegIntersectlist[counter - 1].PointInSegmentCoordinateLimits(pp11);
                            var c12 = SegIntersectlist[counter - 1].PointInSegmentCoordinateLimits(pp12);

                            if (c11 && !c12)
                                upperLeft = pp11;
                            else if (c12 && !c11)
                                upperLeft = pp12;
                            else
                            {
                                SegIntersectlist[counter - 1].PointInSegmentCoordinateLimits(pp11, out double ssa);
                                SegIntersectlist[counter - 1].PointInSegmentCoordinateLimits(pp12, out double ssb);
                                if (ssa < ssb)
                                    upperLeft = pp11;
                                else
                                    upperLeft = pp12;
                            }
                        }
                        if (upperLeft == null)
                        {
                            BorderPolygonFlag = false;
                        }
                        else
                        {
                            ClPol.Point4 = upperLeft.Clone();
                        }

                        // The defaults 1 and 0 remain only when a whole corner pair is missing,
                        // and in that case BorderPolygonFlag is already false. Otherwise, each
                        // height takes the y of whichever corner of its pair exists.
                        double upperY = 1;
                        double lowerY = 0;
                        if (((lowerLeft == null && lowerRight == null) || (upperRight == null && upperLeft == null)))
                        {
                            BorderPolygonFlag = false;
                        }
                        else
                        {
                            if (lowerLeft == null)
                            {
                                lowerY = lowerRight.y;
                            }
                            else
                            {
                                lowerY = lowerLeft.y;
                            }
                            if (upperRight == null)
                            {
                                upperY = upperLeft.y;
                            }
                            else
                            {
                                upperY = upperRight.y;
                            }
                        }

                        bool ExceptionFlag;
                        if (!BorderPolygonFlag)
                        {
                            ExceptionFlag = (Math.Round(Math.Abs(upperLine.P1.y - lowerLine.P1.y), -(int)Math.Log10(GeometricParameters.ZeroDist)) > GeometricParameters.ZeroDist);
                        }
                        else
                        {
                            ExceptionFlag = false;
                        }

                        // A piece is kept only when it has all four corners and a nonzero height.
                        // It is still dropped when both sides are straight and the lower and upper
                        // corner pairs each share one x, which is a zero-width strip between two
                        // straight edges.
                        if (BorderPolygonFlag && upperY != lowerY)
                        {
                            if (!(lowerLeft.x == lowerRight.x && upperRight.x == upperLeft.x &&
                                SegIntersectlist[counter - 1].Type == SegmentType.Straight &&
                                SegIntersectlist[counter].Type == SegmentType.Straight
                                ))
                            {
                                // The piece takes the chosen polygon's material and, for each
                                // side, whether the crossed edge is an arc and what its centre is.
                                // CalculateD5D6 needs these fields and the corners to be set
                                // before it runs.
                                ClPol.MaterialIndex = locatedIn.MaterialIndexProperty;
                                ClPol.LeftSideCurved = SegIntersectlist[counter - 1].Type == SegmentType.CircleArc;
                                ClPol.LeftArcCenter = SegIntersectlist[counter - 1].ArcCenter;
                                ClPol.RightSideCurved = SegIntersectlist[counter].Type == SegmentType.CircleArc;
                                ClPol.RightArcCenter = SegIntersectlist[counter].ArcCenter;
                                ClPol.CalculateD5D6();
                                TempCLPolygons[j - 2].Add(ClPol);
                            }
                        }
                    }
                }
                // X keeps the current crossing as the left end of the next gap. counter is the
                // index of item, so PointXs[counter] is item itself.
                X = PointXs[counter]; counter++;
            }
        }
    }
    /// <summary>
    /// A four-cornered band piece whose left side runs from Point1 to Point4 and whose right side
    /// runs from Point2 to Point3; either side may be a circular arc. As built by
    /// CreateBetween2YPoints, Point1 and Point2 lie on the band's lower line and Point3 and Point4
    /// on its upper line.
    /// </summary>
    [Serializable]
    public class CurviLinearPolygon
    {
        /// <summary>
        /// Stays -1 until a material is assigned; CreateBetween2YPoints copies the containing
        /// polygon's MaterialIndexProperty into it.
        /// </summary>
        public int MaterialIndex = -1;
        public int MaterialSegmentIndex = -1;
        public List<double> YtoBreak = new List<double>();
        public bool IsBackground = false;
        public bool IsReinforcementAndHandleAsConcLoad = false;

        public Point Point1;
        public Point Point2;
        public Point Point3;
        public Point Point4;

        public Point LeftArcCenter;
        public Point RightArcCenter;
        public bool LeftSideCurved = false;
        public bool RightSideCurved = false;

        /// <summary>
        /// value is: left side above (+1) of bar  OR left side below (-1) of bar  OR zero.
        /// </summary>
        public int D5 = 0;
        /// <summary>
        /// value is: right side above (+1) of bar  OR right side below (-1) of bar  OR zero.
        /// </summary>
        public int D6 = 0;

        /// <summary>
        /// Clone copies only the 2 by 5 block of this array, together with the two flags below.
        /// </summary>
        public double[,] Integrations;
        public bool IntegrCalculatedForAll;
        public bool IntegrCalculatedForAxial;

        /// <summary>
        /// Sets D5 and D6 from the side of each curved side's chord on which its arc centre lies,
        /// measured horizontally at the centre's height. D5 is -1 when the left centre is left of
        /// the Point1–Point4 chord and +1 when it is right of it. D6 is +1 when the right centre is
        /// left of the Point2–Point3 chord and -1 when it is right of it. Straight sides and
        /// zero-length chords give 0. For example, Point1 (0, 0), Point4 (0, 4) and centre (-3, 2)
        /// give D5 = -1.
        /// </summary>
        public void CalculateD5D6()
        {
            D5 = 0;
            if (LeftSideCurved)
            {
                if (Point1.Equals(Point4))
                {
                    D5 = 0;
                }
                else
                {
                    Segment lineeq = new Segment(Point1, Point4, SegmentType.Straight, null);
                    if (lineeq.xEquals)
                    {
                        if (LeftArcCenter.x < lineeq.P1.x)
                        {
                            D5 = -1;
                        }
                        else
                        {
                            D5 = 1;
                        }
                    }
                    else if (lineeq.lamda < 0)
                    {
                        // For a chord with negative slope, a centre below the line lies
                        // horizontally to its left and so gets -1. With a positive slope, the left
                        // side is the region above the line.
                        if ((lineeq.lamda * LeftArcCenter.x + lineeq.b) > LeftArcCenter.y)
                        {
                            D5 = -1;
                        }
                        else
                        {
                            D5 = 1;
                        }

                    }
                    else
                    {
                        if ((lineeq.lamda * LeftArcCenter.x + lineeq.b) < LeftArcCenter.y)
                        {
                            D5 = -1;
                        }
                        else
                        {
                            D5 = 1;
                        }
                    }
                }
            }


            D6 = 0;
            if (RightSideCurved)
            {

                if (Point2.Equals(Point3))
                {
                    D6 = 0;
                }
                else
                {
                    Segment lineeq2 = new Segment(Point2, Point3, SegmentType.Straight, null);
                    if (lineeq2.xEquals)
                    {
                        if (RightArcCenter.x > lineeq2.P1.x)
                        {
                            D6 = -1;
                        }
                        else
                        {
                            D6 = 1;
                        }
                    }
                    else if (lineeq2.lamda < 0)
                    {
                        // These signs mirror D5: on the right side, a centre horizontally left of
                        // the chord gives +1.
                        if ((lineeq2.lamda * RightArcCenter.x + lineeq2.b) > RightArcCenter.y)
                        {
                            D6 = 1;
                        }
                        else
                        {
                            D6 = -1;
                        }

                    }
                    else
                    {
                        if ((lineeq2.lamda * RightArcCenter.x + lineeq2.b) < RightArcCenter.y)
                        {
                            D6 = 1;
                        }
                        else
                        {
                            D6 = -1;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Builds the left side as a new segment: a straight side runs from Point4 down to Point1,
        /// and an arc's start is chosen by D5. Arcs sweep counterclockwise from P1 to P2, so with
        /// the centre to the right (D5 = 1), Point4 at 135 and Point1 at 225 degrees around it,
        /// starting at Point4 sweeps the 90 degrees through 180.
        /// </summary>
        public Segment LeftSegment
        {
            get
            {
                Segment Seg = null;
                if (LeftSideCurved)
                {
                    if (D5 == 1)
                    {
                        Seg = new Segment(Point4, Point1, SegmentType.CircleArc, LeftArcCenter);
                    }
                    else
                    {
                        Seg = new Segment(Point1, Point4, SegmentType.CircleArc, LeftArcCenter);
                    }
                }
                else
                {
                    Seg = new Segment(Point4, Point1, SegmentType.Straight, null);
                }
                return Seg;
            }
        }

        /// <summary>
        /// Builds the right side: a straight side runs from Point2 up to Point3. For an arc with
        /// the centre to the left (D6 = 1), Point2 at 315 and Point3 at 45 degrees, starting at
        /// Point2 gives a 90-degree counterclockwise sweep through 0.
        /// </summary>
        public Segment RightSegment
        {
            get
            {
                Segment Seg = null;
                if (RightSideCurved)
                {
                    if (D6 == 1)
                    {
                        Seg = new Segment(Point2, Point3, SegmentType.CircleArc, RightArcCenter);
                    }
                    else
                    {
                        Seg = new Segment(Point3, Point2, SegmentType.CircleArc, RightArcCenter);
                    }
                }
                else
                {
                    Seg = new Segment(Point2, Point3, SegmentType.Straight, null);
                }
                return Seg;
            }
        }

        /// <summary>
        /// Copies the piece. Point1 to Point4 must be non-null, while a missing arc centre stays
        /// null. Integrations, when present, is copied element by element into a new 2 by 5 array,
        /// so it must be at least that size.
        /// </summary>
        public CurviLinearPolygon Clone()
        {
            var Cl = new CurviLinearPolygon();
            Cl.Point1 = Point1.Clone();
            Cl.Point2 = Point2.Clone();
            Cl.Point3 = Point3.Clone();
            Cl.Point4 = Point4.Clone();
            Cl.MaterialIndex = MaterialIndex;
            Cl.MaterialSegmentIndex = MaterialSegmentIndex;
            Cl.IsBackground = IsBackground;

            if (LeftArcCenter != null)
            {
                Cl.LeftArcCenter = LeftArcCenter.Clone();
            }

            if (RightArcCenter != null)
            {
                Cl.RightArcCenter = RightArcCenter.Clone();
            }

            Cl.D5 = D5;
            Cl.D6 = D6;
            Cl.LeftSideCurved = LeftSideCurved;
            Cl.RightSideCurved = RightSideCurved;
            Cl.IntegrCalculatedForAll = IntegrCalculatedForAll;
            Cl.IntegrCalculatedForAxial = IntegrCalculatedForAxial;
            Cl.IsReinforcementAndHandleAsConcLoad = IsReinforcementAndHandleAsConcLoad;
            if (Integrations != null)
            {
                Cl.Integrations = new double[2, 5];
                for (int i = 1; i <= 2; i++)
                {
                    for (int j = 1; j <= 5; j++)
                    {
                        Cl.Integrations[i - 1, j - 1] = Integrations[i - 1, j - 1];
                    }
                }
            }
            return Cl;
        }
    }

    /// <summary>
    /// A straight segment from P1 to P2, or a circular arc about ArcCenter that runs
    /// counterclockwise from P1 to P2. When P2 sits at P1's angle, the arc is a full circle with
    /// TotalAngle 360.
    /// </summary>
    [Serializable]
    public class Segment
    {
        public Point P1;
        public Point P2;
        public SegmentType Type;
        public Point ArcCenter;

        public Segment() { }
        public Segment(Point _P1, Point _P2) : this(_P1, _P2, SegmentType.Straight, null) { }
        public Segment(Point _P1, Point _P2, SegmentType _Type) : this(_P1, _P2, _Type, null) { }
        /// <summary>
        /// Stores clones of the given points, so P1 and P2 must be non-null. ArcCenter stays null
        /// when none is given, as for straight segments.
        /// </summary>
        public Segment(Point _P1, Point _P2, SegmentType _Type, Point _ArcCenter)
        {
            P1 = _P1.Clone();
            P2 = _P2.Clone();
            Type = _Type;
            if (_ArcCenter != null)
            {
                ArcCenter = _ArcCenter.Clone();
            }
        }

        /// <summary>
        /// Measured from P1 only, so P2's distance to the centre is never checked here.
        /// </summary>
        public double Radius
        {
            get
            {
                return Tools.DistanceBetweenPoints(P1, ArcCenter);
            }
        }

        public double minx
        {
            get { return Math.Min(P1.x, P2.x); }
        }
        public double miny
        {
            get { return Math.Min(P1.y, P2.y); }
        }
        public double maxx
        {
            get { return Math.Max(P1.x, P2.x); }
        }
        public double maxy
        {
            get { return Math.Max(P1.y, P2.y); }
        }

        public double Dx
        {
            get { return P2.x - P1.x; }
        }

        public double Dy
        {
            get { return P2.y - P1.y; }
        }

        /// <summary>
        /// The slope Dy / Dx of the line through the ends. For a vertical segment Dx is zero or
        /// tiny, so callers such as CalculateD5D6 and PointOnSegment test xEquals first.
        /// </summary>
        public double lamda
        {
            get { return Dy / Dx; }
        }

        /// <summary>
        /// The intercept at x = 0, so the line is y = lamda * x + b. For example, P1 (1, 3) and P2
        /// (3, 7) give lamda 2 and b 1.
        /// </summary>
        public double b
        {
            get { return P1.y - lamda * P1.x; }
        }

        /// <summary>
        /// True when the segment is vertical within ZeroDist; yEquals is the horizontal
        /// counterpart.
        /// </summary>
        public bool xEquals
        {
            get
            {
                return Math.Abs(Dx) < GeometricParameters.ZeroDist;
            }
        }

        public bool yEquals
        {
            get
            {
                return Math.Abs(Dy) < GeometricParameters.ZeroDist;
            }
        }

        public double theta1
        {
            get
            {
                return GetAngleAtPoint(P1);
            }
        }

        public double theta2
        {
            get
            {
                return GetAngleAtPoint(P2);
            }
        }

        /// <summary>
        /// The counterclockwise sweep of the arc from P1 to P2, in degrees. It is 360 when P2 is
        /// within the angular tolerance of P1.
        /// </summary>
        public double TotalAngle
        {
            get
            {
                return GetAngleFromP1ToPointAtTheta(this.theta2);
            }
        }

        /// <summary>
        /// Divides by Radius rather than by p's own distance to the centre, so the cosine and sine
        /// are exact only for points on the circle.
        /// </summary>
        public double GetAngleAtPoint(Point p)
        {
            double cosangle = (p.x - ArcCenter.x) / Radius;
            return Tools.GetAngleInDegrees((p.y - ArcCenter.y) / Radius, cosangle);
        }

        /// <summary>
        /// Returns the counterclockwise angle from theta1 to theta, made positive. For example,
        /// theta1 = 350 and theta = 10 give -340 + 360 = 20. A theta within ZeroDist / Radius of
        /// theta1 returns 360, so an end at P1 counts as a full turn.
        /// </summary>
        public double GetAngleFromP1ToPointAtTheta(double theta)
        {
            if (Math.Abs(this.theta1 - theta) < GeometricParameters.ZeroDist / Radius)
            {
                return 360;
            }
            double a = theta - this.theta1;
            if (a < 0)
            {
                return 360 + a;
            }
            else
            {
                return a;
            }
        }

        /// <summary>
        /// For a straight segment, a vertical one checks x within ZeroDist and y within the end
        /// range; otherwise the vertical gap to y = lamda * x + b must be under ZeroDist and p must
        /// be inside the limits. For an arc, p's distance to the centre must match Radius within
        /// ZeroDist and its angle must fall in the arc's range.
        /// </summary>
        public bool PointOnSegment(Point p)
        {
            if (Type == SegmentType.Straight)
            {
                if (this.xEquals)
                {
                    return Math.Abs(p.x - P1.x) < GeometricParameters.ZeroDist && p.y + GeometricParameters.ZeroDist >= miny && p.y - GeometricParameters.ZeroDist <= maxy;
                }
                else
                {
                    return Math.Abs(lamda * p.x + b - p.y) < GeometricParameters.ZeroDist && PointInSegmentCoordinateLimits(p);
                }
            }
            else
            {
                return (Math.Abs(Radius - Math.Sqrt(Math.Pow(p.x - ArcCenter.x, 2) +
                    Math.Pow(p.y - ArcCenter.y, 2))) <= GeometricParameters.ZeroDist) && PointInSegmentCoordinateLimits(p);
            }
        }

        /// <summary>
        /// Tests only range, not closeness to the line or circle. For a straight segment, p must
        /// fall inside the x and y ranges of the ends with ZeroDist slack, and an axis is skipped
        /// when the segment has no extent along it. A segment with no extent at all needs p equal
        /// to P1.
        /// </summary>
        public bool PointInSegmentCoordinateLimits(Point p)
        {
            if (Type == SegmentType.Straight)
            {
                bool c1 = true;
                bool c2 = true;
                if (!xEquals)
                {
                    c1 = (p.x + GeometricParameters.ZeroDist >= minx && p.x - GeometricParameters.ZeroDist <= maxx);
                }
                if (!yEquals)
                {
                    c2 = (p.y + GeometricParameters.ZeroDist >= miny && p.y - GeometricParameters.ZeroDist <= maxy);
                }
                if (xEquals && yEquals)
                {
                    return p.Equals(P1);
                }
                else
                {
                    return c1 && c2;
                }

            }
            else
            {
                // A full circle accepts every point.
                if (TotalAngle == 360)
                {
                    return true;
                }
                
                double dist = Tools.DistanceBetweenPoints(ArcCenter, p);
                double c = (p.x - ArcCenter.x) / dist;
                double s = (p.y - ArcCenter.y) / dist;
                double theta = Tools.GetAngleInDegrees(s, c);
                double error = GeometricParameters.ZeroAngle;
                // The slack is ZeroAngle degrees, folded below 180 if it were ever set above that.
                if (error > 180) {
                    error = 360 - error;
                }
                // When theta2 > theta1, the arc does not pass 0 degrees and theta must lie in
                // theta1..theta1 + TotalAngle, widened by error. Otherwise the arc wraps: for
                // example, theta1 = 300 and theta2 = 30 accept 10 or 320 but reject 100.
                if (theta2 > theta1)
                {
                    return ((theta + error >= theta1) && (theta - error <= theta1 + TotalAngle));
                }
                else
                {
                    return (theta + error >= theta1) || (theta - error <= theta2);
                }
            }
        }

        /// <summary>
        /// Runs the same range test and also returns d, which CreateBetween2YPoints uses to rank
        /// two candidate points. For a straight segment, d is p's distance to the nearer end in x,
        /// replaced by the same distance in y when the segment is not horizontal. A zero-length
        /// segment returns true with d = 0.
        /// </summary>
        public bool PointInSegmentCoordinateLimits(Point p, out double d)
        {
            d = 0;
            if (Type == SegmentType.Straight)
            {
                bool c1 = true;
                bool c2 = true;
                if (!xEquals)
                {
                    c1 = (p.x + GeometricParameters.ZeroDist >= minx && p.x - GeometricParameters.ZeroDist <= maxx);
                    d = Math.Min(Math.Abs(p.x - minx), Math.Abs(p.x - maxx));
                }
                if (!yEquals)
                {
                    c2 = (p.y + GeometricParameters.ZeroDist >= miny && p.y - GeometricParameters.ZeroDist <= maxy);
                    d = Math.Min(Math.Abs(p.y - miny), Math.Abs(p.y - maxy));
                }
                return c1 && c2;
            }
            else
            {
                if (TotalAngle == 360)
                {
                    return true;
                }                
                double dist = Tools.DistanceBetweenPoints(ArcCenter, p);
                double c = (p.x - ArcCenter.x) / dist;
                double s = (p.y - ArcCenter.y) / dist;
                // The angular slack erro is the change in p's angle when p moves down by ZeroDist,
                // so the tolerance shrinks as p lies farther from the centre.
                double sprime = (p.y - ArcCenter.y - GeometricParameters.ZeroDist) / dist;
                double theta = Tools.GetAngleInDegrees(s, c);
                var m = Tools.GetAngleInDegrees(sprime, c);
                double erro = Math.Abs(theta - m);
                if (theta2 > theta1)
                {
                    // d is the angle to the nearer arc end, negated when p lies inside the arc.
                    // Ranking by the smaller d therefore prefers a point inside and, among inside
                    // points, the one farther from the ends.
                    d = Math.Min(Math.Abs(theta - theta1), Math.Abs(theta - (theta1 + TotalAngle)));
                    if (theta >= theta1 && theta <= theta1 + TotalAngle)
                    {
                        d = d * -1;
                    }
                    return (theta + erro >= theta1) && (theta - erro <= theta1 + TotalAngle);
                }
                else
                {
                    d = Math.Min(Math.Abs(theta - theta1), Math.Abs(theta - theta2));
                    if (theta >= theta1 || theta <= theta2)
                    {
                        d = d * -1;
                    }
                    return (theta + erro >= theta1) || (theta - erro <= theta2);
                }
            }
        }

        /// <summary>
        /// A ratio of 0 gives P1 and a ratio of 1 gives P2. A straight segment interpolates
        /// linearly, while an arc advances the angle. For example, centre (0, 0), Radius 2, theta1
        /// 0, TotalAngle 90 and ratio 0.5 give 45 degrees, about (1.414, 1.414).
        /// </summary>
        public Point GetPointRelativeToLength(double ratio)
        {
            if (Type == SegmentType.Straight)
            {
                return new Point((1 - ratio) * P1.x + ratio * P2.x,
                                 (1 - ratio) * P1.y + ratio * P2.y);
            }
            else
            {
                var theta = theta1 + TotalAngle * ratio;

                var xx = Radius * Math.Cos(Math.PI * theta / 180.0);
                var yy = Radius * Math.Sin(Math.PI * theta / 180.0);
                return new Point(ArcCenter.x + xx, ArcCenter.y + yy);

            }
        }

        /// <summary>
        /// Segments of different type never match. Arcs also need equal centres and radii within
        /// ZeroDist, and two full circles then match whatever their end points. In all other cases
        /// the ends must match in either direction, so a reversed segment equals the original;
        /// List.IndexOf in CalculateYPoints goes through this method.
        /// </summary>
        public override bool Equals(Object obj)
        {
            if (obj.GetType() == typeof(Segment))
            {
                Segment seg = (Segment)obj;
                if (this.Type != seg.Type)
                {
                    return false;
                }
                if (this.Type == SegmentType.CircleArc)
                {
                    if (!this.ArcCenter.Equals(seg.ArcCenter) || Math.Abs(seg.Radius - this.Radius) > GeometricParameters.ZeroDist)
                    {
                        return false;
                    }
                    if (this.TotalAngle == 360 && seg.TotalAngle == 360 && Math.Abs(seg.Radius - this.Radius) <= GeometricParameters.ZeroDist)
                    {
                        return true;
                    }
                }

                if ((this.P1.Equals(seg.P1) && this.P2.Equals(seg.P2))
                    ||
                    (this.P1.Equals(seg.P2) && this.P2.Equals(seg.P1)))
                {
                    return true;
                }
                else
                {
                    return false;
                }

            }
            else
            {
                return false;
            }
        }

        /// <summary>
        /// Builds new points from the coordinates, so an arc's ArcCenter must be non-null. A
        /// straight segment's clone gets no centre.
        /// </summary>
        public Segment Clone()
        {
            if (Type == SegmentType.Straight)
            {
                return new Segment(new Point(P1.x, P1.y), new Point(P2.x, P2.y), this.Type, null);
            }
            else
            {
                return new Segment(new Point(P1.x, P1.y), new Point(P2.x, P2.y), this.Type, new Point(ArcCenter.x, ArcCenter.y));
            }
        }

        /// <summary>
        /// Returns a new segment built from Point.RotateSystem applied to both ends and, for arcs
        /// only, to the centre.
        /// </summary>
        public Segment RotateSystem(double angleInRad)
        {
            var p1new = P1.RotateSystem(angleInRad);
            var p2new = P2.RotateSystem(angleInRad);
            Point newcenter = null;
            if (Type == SegmentType.CircleArc)
            {
                newcenter = ArcCenter.RotateSystem(angleInRad);
            }
            return new Segment(p1new, p2new, Type, newcenter);
        }

        /// <summary>
        /// Returns a new segment built from Point.TranslateOrigin applied to both ends and, for
        /// arcs only, to the centre.
        /// </summary>
        public Segment TranslateOrigin(double _x, double _y)
        {
            var p1new = P1.TranslateOrigin(_x, _y);
            var p2new = P2.TranslateOrigin(_x, _y);
            Point newcenter = null;
            if (Type == SegmentType.CircleArc)
            {
                newcenter = ArcCenter.TranslateOrigin(_x, _y);
            }
            return new Segment(p1new, p2new, Type, newcenter);
        }
    }

    /// <summary>
    /// Global tolerances read by Segment and CreateBetween2YPoints. ZeroDist covers distances,
    /// including the cut-line overshoot and the equal-radius test. ZeroAngle, in degrees, covers
    /// the arc range check of the one-argument PointInSegmentCoordinateLimits. Both are static and
    /// writable, so a change affects every later call, including the parallel calls from Create.
    /// </summary>
    public class GeometricParameters
    {
        public static double ZeroDist = 0.000001;
        public static double ZeroAngle = 0.001; // degrees
    }

}
