/*
 * Splits a curvilinear quadrilateral, whose left and right sides may be circular arcs, into small
 * polygons along a rectangular grid. Divide builds sorted x and y cut lists with steps no larger
 * than MaxDist_x and MaxDist_y. It then goes round each grid cell from bottom-left to
 * bottom-right, top-right and top-left, collecting the cell corners and the points where the cell
 * edges cross the quadrilateral's boundary. PointInsideCLPolygon, PointOnSegment and
 * FindInterSections classify those points; outside points are dropped, and the rest are joined by
 * straight segments or, along a curved side, by arcs on that side's centre. A cell becomes a
 * Polygon with the source material index only if it yields at least two segments and no arc wider
 * than 90.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace Geometry
{
    /// <summary>
    /// All members are static, so the only state shared between calls is the pair of step limits
    /// below.
    /// </summary>
    public class CLPolygonDividor
    {
        /// <summary>
        /// Both limits are public and mutable, so a change affects every later Divide call. Each is
        /// capped further by the polygon's own extent; for example, a width of 0.02 gives an x step
        /// of 0.02, not 0.03.
        /// </summary>
        public static double MaxDist_x = 0.03;//  Subdividing max distance
        public static double MaxDist_y = 0.03;//  Subdividing max distance

        /// <summary>
        /// Classification of one point of a grid cell relative to the curvilinear polygon, used
        /// only inside Divide.
        /// </summary>
        public enum PointLocation
        {
            inside,
            outside,
            /// <summary>
            /// Marks a crossing point that PointOnSegment did not confirm on the boundary. Divide
            /// rewrites it to onside before building segments, so it never reaches the
            /// segment-building step.
            /// </summary>
            intersection,
            onside
        }

        /// <summary>
        /// Returns an empty list when the computed width or height is negative. Otherwise it
        /// returns one Polygon per grid cell that keeps enough boundary after clipping, in
        /// column-major order from the smallest x and, within a column, from the smallest y.
        /// </summary>
        public static List<Polygon> Divide(CurviLinearPolygon CLPol)
        {
            List<Polygon> divided_polygons = new List<Polygon>();

            // Point1 is taken as the bottom and Point3 as the top; if Point3 lies below Point1, h
            // is negative and nothing is produced.
            double y0 = CLPol.Point1.y;
            double y1 = CLPol.Point3.y;

            // The left bound starts at the leftmost of the two left corners. When the left side is
            // curved, the points returned by Tools.FindTangent may push it further left, but only
            // if they lie strictly between the bottom and top y.
            double xx0 = Math.Min(CLPol.Point1.x, CLPol.Point4.x);
            if (CLPol.LeftSideCurved)
            {
                Point t0, t1;
                double s0, s1;
                Tools.FindTangent(true, 0, CLPol.LeftSegment, out t0, out s0, out t1, out s1);

                if (t0 != null)
                {
                    if (t0.y > y0 && t0.y < y1)
                    {
                        xx0 = Math.Min(xx0, t0.x);
                    }
                }
                if (t1 != null)
                {
                    if (t1.y > y0 && t1.y < y1)
                    {
                        xx0 = Math.Min(xx0, t1.x);
                    }
                }
            }
            // Mirror of the left bound: the rightmost right corner, widened by the right segment's
            // returned points that lie strictly between y0 and y1.
            double xx1 = Math.Max(CLPol.Point2.x, CLPol.Point3.x);
            if (CLPol.RightSideCurved)
            {
                Point t0, t1;
                double s0, s1;
                Tools.FindTangent(true, 0, CLPol.RightSegment, out t0, out s0, out t1, out s1);
                if (t0 != null)
                {
                    if (t0.y > y0 && t0.y < y1)
                    {
                        xx1 = Math.Max(xx1, t0.x);
                    }
                }
                if (t1 != null)
                {
                    if (t1.y > y0 && t1.y < y1)
                    {
                        xx1 = Math.Max(xx1, t1.x);
                    }
                }
            }

            double width = xx1 - xx0;
            double h = CLPol.Point3.y - CLPol.Point1.y;

            // Degenerate input with inverted extents yields no polygons at all rather than an
            // exception.
            if (width < 0 || h < 0)
            {
                return divided_polygons;
            }

            double d_dist_x = MaxDist_x;
            double d_dist_y = MaxDist_y;

            // A zero extent keeps the full MaxDist step. A step of Min(MaxDist, 0) would be zero,
            // and the while loop below would then never advance.
            if (width != 0)
            {
                d_dist_x = Math.Min(MaxDist_x, width);
            }
            if (h != 0)
            {
                d_dist_y = Math.Min(MaxDist_y, h);
            }

            // The loop always adds xx0 first because width is non-negative, so the list is never
            // empty. Example: xx0 = 0, xx1 = 0.07, step 0.03 gives 0, 0.03, 0.06.
            List<double> x = new List<double>();
            double xx = xx0;
            while (xx <= xx1)
            {
                x.Add(xx);
                xx += d_dist_x;
            }
            // Closes the grid at the right bound when repeated addition stopped short. In the
            // example above, 0.07 is appended because 0.06 is farther than ZeroDist from it.
            if (Math.Abs(x[x.Count - 1] - xx1) > GeometricParameters.ZeroDist)
            {
                x.Add(xx1);
            }



            // Same stepping in y from Point1.y up to Point3.y, with the top value appended when
            // the last step misses it.
            List<double> y = new List<double>();
            double yy = CLPol.Point1.y;
            while (yy <= CLPol.Point3.y)
            {
                y.Add(yy);
                yy += d_dist_y;
            }
            if (Math.Abs(y[y.Count - 1] - CLPol.Point3.y) > GeometricParameters.ZeroDist)
            {
                y.Add(CLPol.Point3.y);
            }


            // Each corner coordinate becomes a cut line unless one already lies within ZeroDist of
            // it. This puts the cuts where the straight top and bottom edges start and end. The
            // lists are still unsorted here, which is fine for Exists.
            double val = 0;
            val = CLPol.Point1.x;
            if (!x.Exists(w => Math.Abs(w - val) < GeometricParameters.ZeroDist))
            {
                x.Add(val);
            }
            val = CLPol.Point2.x;
            if (!x.Exists(w => Math.Abs(w - val) < GeometricParameters.ZeroDist))
            {
                x.Add(val);
            }
            val = CLPol.Point3.x;
            if (!x.Exists(w => Math.Abs(w - val) < GeometricParameters.ZeroDist))
            {
                x.Add(val);
            }
            val = CLPol.Point4.x;
            if (!x.Exists(w => Math.Abs(w - val) < GeometricParameters.ZeroDist))
            {
                x.Add(val);
            }


            val = CLPol.Point1.y;
            if (!y.Exists(w => Math.Abs(w - val) < GeometricParameters.ZeroDist))
            {
                y.Add(val);
            }
            val = CLPol.Point2.y;
            if (!y.Exists(w => Math.Abs(w - val) < GeometricParameters.ZeroDist))
            {
                y.Add(val);
            }
            val = CLPol.Point3.y;
            if (!y.Exists(w => Math.Abs(w - val) < GeometricParameters.ZeroDist))
            {
                y.Add(val);
            }
            val = CLPol.Point4.y;
            if (!y.Exists(w => Math.Abs(w - val) < GeometricParameters.ZeroDist))
            {
                y.Add(val);
            }

            // Sorting is required because the corner values were appended at the end. The cell
            // loop below assumes consecutive entries are neighbours.
            x.Sort();
            y.Sort();



            double xt, xst;
            double yt, yst;

            // The cell walk treats each list entry as the far edge of a cell and the previous
            // entry as its near edge. Starting from xx0 and y0 makes the first entry produce a
            // zero-width step, which is skipped.
            xt = xx0;
            yt = y0;

            foreach (double xsg in x)
            {
                xst = xsg - xt;
                xt = xsg;

                // Zero steps come from the first entry or from coincident cut values; they would
                // give degenerate cells.
                if (xst != 0)
                {
                    yt = y0;
                    foreach (double ysg in y)
                    {
                        yst = ysg - yt;
                        yt = ysg;

                        if (yst != 0)
                        {
                            //  The rectangle is basically: [new Point(xsg - xst, ysg - yst), new Point(xsg, ysg)]

                            Point p00 = new Point(xsg - xst, ysg - yst);
                            Point p01 = new Point(xsg, ysg - yst);
                            Point p11 = new Point(xsg, ysg);
                            Point p10 = new Point(xsg - xst, ysg);

                            // Corner tests count points lying on the polygon boundary as inside.
                            bool pt00 = PointInsideCLPolygon(CLPol, p00);
                            bool pt01 = PointInsideCLPolygon(CLPol, p01);
                            bool pt11 = PointInsideCLPolygon(CLPol, p11);
                            bool pt10 = PointInsideCLPolygon(CLPol, p10);

                            // The four cell edges are built as straight segments so that each can
                            // be intersected with the polygon boundary.
                            Segment segbottom = new Segment(new Point(xsg - xst, ysg - yst), new Point(xsg, ysg - yst), SegmentType.Straight, null);
                            Segment segtop = new Segment(new Point(xsg - xst, ysg), new Point(xsg, ysg), SegmentType.Straight, null);
                            Segment segleft = new Segment(new Point(xsg - xst, ysg - yst), new Point(xsg - xst, ysg), SegmentType.Straight, null);
                            Segment segright = new Segment(new Point(xsg, ysg - yst), new Point(xsg, ysg), SegmentType.Straight, null);

                            List<Segment> co = new List<Segment>();
                            Point ipsb1 = null;
                            Point ipsb2 = null;

                            // The crossings on each edge are ordered so that appending them in
                            // edge order walks round the cell. The bottom goes left to right, the
                            // right goes upward, the top goes right to left and the left goes
                            // downward. A single crossing needs no ordering. The withSegments
                            // output is not used here.
                            FindInterSections(CLPol, segbottom, out ipsb1, out ipsb2, out co);
                            if (ipsb1 != null && ipsb2 != null)
                            {
                                if (ipsb1.x > ipsb2.x)
                                {
                                    Point tp = ipsb1.Clone();
                                    ipsb1 = ipsb2.Clone();
                                    ipsb2 = tp.Clone();
                                }
                            }

                            Point ipst1 = null;
                            Point ipst2 = null;
                            FindInterSections(CLPol, segtop, out ipst1, out ipst2, out co);
                            if (ipst1 != null && ipst2 != null)
                            {
                                if (ipst1.x < ipst2.x)
                                {
                                    Point tp = ipst1.Clone();
                                    ipst1 = ipst2.Clone();
                                    ipst2 = tp.Clone();
                                }
                            }

                            Point ipsl1 = null;
                            Point ipsl2 = null;
                            FindInterSections(CLPol, segleft, out ipsl1, out ipsl2, out co);
                            if (ipsl1 != null && ipsl2 != null)
                            {
                                if (ipsl1.y < ipsl2.y)
                                {
                                    Point tp = ipsl1.Clone();
                                    ipsl1 = ipsl2.Clone();
                                    ipsl2 = tp.Clone();
                                }
                            }

                            Point ipsr1 = null;
                            Point ipsr2 = null;
                            FindInterSections(CLPol, segright, out ipsr1, out ipsr2, out co);
                            if (ipsr1 != null && ipsr2 != null)
                            {
                                if (ipsr1.y > ipsr2.y)
                                {
                                    Point tp = ipsr1.Clone();
                                    ipsr1 = ipsr2.Clone();
                                    ipsr2 = tp.Clone();
                                }
                            }

                            // cellPoints, insideFlags and crossingFlags are parallel lists and
                            // must stay the same length. insideFlags marks corners found inside,
                            // and crossingFlags marks crossing points.
                            List<Point> cellPoints = new List<Point>();
                            List<bool> insideFlags = new List<bool>();
                            List<bool> crossingFlags = new List<bool>();

                            // A crossing that coincides with a cell corner is discarded, because
                            // the corner itself is already added to the walk. Keeping it would
                            // create a zero-length edge.
                            if (ipsb1 != null)
                            {
                                if (ipsb1.Equals(p00) || ipsb1.Equals(p01) || ipsb1.Equals(p11) || ipsb1.Equals(p10))
                                {
                                    ipsb1 = null;
                                }
                            }
                            if (ipsb2 != null)
                            {
                                if (ipsb2.Equals(p00) || ipsb2.Equals(p01) || ipsb2.Equals(p11) || ipsb2.Equals(p10))
                                {
                                    ipsb2 = null;
                                }
                            }

                            if (ipst1 != null)
                            {
                                if (ipst1.Equals(p00) || ipst1.Equals(p01) || ipst1.Equals(p11) || ipst1.Equals(p10))
                                {
                                    ipst1 = null;
                                }
                            }
                            if (ipst2 != null)
                            {
                                if (ipst2.Equals(p00) || ipst2.Equals(p01) || ipst2.Equals(p11) || ipst2.Equals(p10))
                                {
                                    ipst2 = null;
                                }
                            }

                            if (ipsr1 != null)
                            {
                                if (ipsr1.Equals(p00) || ipsr1.Equals(p01) || ipsr1.Equals(p11) || ipsr1.Equals(p10))
                                {
                                    ipsr1 = null;
                                }
                            }
                            if (ipsr2 != null)
                            {
                                if (ipsr2.Equals(p00) || ipsr2.Equals(p01) || ipsr2.Equals(p11) || ipsr2.Equals(p10))
                                {
                                    ipsr2 = null;
                                }
                            }

                            if (ipsl1 != null)
                            {
                                if (ipsl1.Equals(p00) || ipsl1.Equals(p01) || ipsl1.Equals(p11) || ipsl1.Equals(p10))
                                {
                                    ipsl1 = null;
                                }
                            }
                            if (ipsl2 != null)
                            {
                                if (ipsl2.Equals(p00) || ipsl2.Equals(p01) || ipsl2.Equals(p11) || ipsl2.Equals(p10))
                                {
                                    ipsl2 = null;
                                }
                            }

                            // The walk order is p00, bottom crossings, p01, right crossings, p11,
                            // top crossings, p10, left crossings. A corner is flagged inside only
                            // from its own test, and a crossing is never flagged inside.
                            cellPoints.Add(p00);
                            crossingFlags.Add(false);
                            if (pt00)
                            {
                                insideFlags.Add(true);
                            }
                            else
                            {
                                insideFlags.Add(false);
                            }

                            if (ipsb1 != null)
                            {
                                cellPoints.Add(ipsb1);
                                insideFlags.Add(false);
                                crossingFlags.Add(true);
                            }
                            if (ipsb2 != null)
                            {
                                cellPoints.Add(ipsb2);
                                insideFlags.Add(false);
                                crossingFlags.Add(true);
                            }




                            cellPoints.Add(p01);
                            crossingFlags.Add(false);
                            if (pt01)
                            {
                                insideFlags.Add(true);
                            }
                            else
                            {
                                insideFlags.Add(false);
                            }

                            if (ipsr1 != null)
                            {
                                cellPoints.Add(ipsr1);
                                insideFlags.Add(false);
                                crossingFlags.Add(true);
                            }
                            if (ipsr2 != null)
                            {
                                cellPoints.Add(ipsr2);
                                insideFlags.Add(false);
                                crossingFlags.Add(true);
                            }







                            cellPoints.Add(p11);
                            crossingFlags.Add(false);
                            if (pt11)
                            {
                                insideFlags.Add(true);
                            }
                            else
                            {
                                insideFlags.Add(false);
                            }

                            if (ipst1 != null)
                            {
                                cellPoints.Add(ipst1);
                                insideFlags.Add(false);
                                crossingFlags.Add(true);
                            }
                            if (ipst2 != null)
                            {
                                cellPoints.Add(ipst2);
                                insideFlags.Add(false);
                                crossingFlags.Add(true);
                            }


                            cellPoints.Add(p10);
                            crossingFlags.Add(false);
                            if (pt10)
                            {
                                insideFlags.Add(true);
                            }
                            else
                            {
                                insideFlags.Add(false);
                            }

                            if (ipsl1 != null)
                            {
                                cellPoints.Add(ipsl1);
                                insideFlags.Add(false);
                                crossingFlags.Add(true);
                            }
                            if (ipsl2 != null)
                            {
                                cellPoints.Add(ipsl2);
                                insideFlags.Add(false);
                                crossingFlags.Add(true);
                            }

                            int n = cellPoints.Count;





                            // Boundary membership is checked first, so a corner lying on a polygon
                            // side counts as onside even though PointInsideCLPolygon also called
                            // it inside.
                            List<PointLocation> res = new List<PointLocation>();
                            for (int k = 1; k <= n; k++)
                            {
                                if (PointOnSegment(CLPol, cellPoints[k - 1]).Count > 0)
                                {
                                    res.Add(PointLocation.onside);
                                }
                                else
                                {
                                    if (insideFlags[k - 1])
                                    {
                                        res.Add(PointLocation.inside);
                                    }
                                    else
                                    {
                                        if (crossingFlags[k - 1])
                                        {
                                            res.Add(PointLocation.intersection);
                                        }
                                        else
                                        {
                                            res.Add(PointLocation.outside);
                                        }
                                    }
                                }
                            }

                            // Indices are collected in ascending order, which the removal loop
                            // below depends on.
                            List<int> todelete = new List<int>();
                            int l = 0;
                            foreach (PointLocation plo in res)
                            {
                                if (plo == PointLocation.outside)
                                {
                                    todelete.Add(l);
                                }
                                l += 1;
                            }

                            // After this pass every kept point is either inside or onside, so the
                            // segment rules below only need those two values.
                            for (int k = 1; k <= res.Count; k++)
                            {
                                if (res[k - 1] == PointLocation.intersection)
                                {
                                    res[k - 1] = PointLocation.onside;
                                }
                            }


                            // Each removal shifts later items left by one, so kl subtracts the
                            // number already removed. For example, todelete [1, 3] removes index 1
                            // and then index 3 - 1 = 2.
                            int kl = 0;
                            for (int k = 1; k <= todelete.Count; k++)
                            {
                                cellPoints.RemoveAt(todelete[k - 1] - kl);
                                res.RemoveAt(todelete[k - 1] - kl);
                                kl += 1;
                            }
                            n = cellPoints.Count;


                            List<Segment> fin = new List<Segment>();
                            Point st = null;
                            Point ex = null;
                            // With zero or one surviving point the cell produces no segments and
                            // is not emitted.
                            if (n > 1)
                            {
                                // k runs one past n so that the last pass closes the loop from the
                                // last point back to the first. On k = 1 only st is set and no
                                // segment is made.
                                for (int k = 1; k <= n + 1; k++)
                                {
                                    if (k == n + 1)
                                    {
                                        st = cellPoints[n - 1].Clone();
                                        ex = cellPoints[0].Clone();
                                    }
                                    else
                                    {
                                        ex = cellPoints[k - 1].Clone();
                                    }
                                    if (k > 1)
                                    {
                                        PointLocation loc1;
                                        if (k == n + 1)
                                        {
                                            loc1 = res[n - 1];
                                        }
                                        else
                                        {
                                            loc1 = res[k - 2];
                                        }

                                        PointLocation loc2;
                                        if (k == n + 1)
                                        {
                                            loc2 = res[0];
                                        }
                                        else
                                        {
                                            loc2 = res[k - 1];
                                        }

                                        // Two boundary points are joined along the boundary piece
                                        // they share. The first piece from the first point's list
                                        // that equals one in the second point's list is used.
                                        if (loc1 == PointLocation.onside && loc2 == PointLocation.onside)
                                        {
                                            Segment segg = null;
                                            List<Segment> withsegments, withsegments2;
                                            if (k == n + 1)
                                            {
                                                withsegments = PointOnSegment(CLPol, cellPoints[n - 1]);
                                                withsegments2 = PointOnSegment(CLPol, cellPoints[0]);
                                            }
                                            else
                                            {
                                                withsegments = PointOnSegment(CLPol, cellPoints[k - 2]);
                                                withsegments2 = PointOnSegment(CLPol, cellPoints[k - 1]);
                                            }

                                            foreach (Segment seg1 in withsegments)
                                            {
                                                bool bf = false;
                                                foreach (Segment seg2 in withsegments2)
                                                {
                                                    if (seg1.Equals(seg2))
                                                    {
                                                        segg = seg1.Clone();
                                                        bf = true;
                                                        break;
                                                    }
                                                }
                                                if (bf)
                                                {
                                                    break;
                                                }
                                            }

                                            // No shared piece means the two points lie on
                                            // different sides, so a straight chord across the cell
                                            // is used.
                                            if (segg == null)
                                            {
                                                fin.Add(new Segment(st, ex, SegmentType.Straight, null));
                                            }
                                            else
                                            {
                                                if (segg.Type == SegmentType.Straight)
                                                {
                                                    fin.Add(new Segment(st, ex, SegmentType.Straight, null));
                                                }
                                                else
                                                {
                                                    // On a curved side, the sign of D5 (D6 on the right)
                                                    // selects the arc direction. With -1 the endpoints
                                                    // are swapped so the arc runs ex to st, with 1 it
                                                    // runs st to ex, and any other value gives a
                                                    // straight segment. If the shared arc contains
                                                    // neither pair of points, nothing is added for this
                                                    // step.
                                                    if (CLPol.LeftSegment.PointOnSegment(st) && CLPol.LeftSegment.PointOnSegment(ex))
                                                    {
                                                        if (CLPol.D5 == -1)
                                                        {
                                                            fin.Add(new Segment(ex, st, SegmentType.CircleArc, segg.ArcCenter));
                                                        }
                                                        else if (CLPol.D5 == 1)
                                                        {
                                                            fin.Add(new Segment(st, ex, SegmentType.CircleArc, segg.ArcCenter));
                                                        }
                                                        else
                                                        {
                                                            fin.Add(new Segment(st, ex, SegmentType.Straight, null));
                                                        }
                                                    }
                                                    else if (CLPol.RightSegment.PointOnSegment(st) && CLPol.RightSegment.PointOnSegment(ex))
                                                    {
                                                        if (CLPol.D6 == -1)
                                                        {
                                                            fin.Add(new Segment(ex, st, SegmentType.CircleArc, segg.ArcCenter));
                                                        }
                                                        else if (CLPol.D6 == 1)
                                                        {
                                                            fin.Add(new Segment(st, ex, SegmentType.CircleArc, segg.ArcCenter));
                                                        }
                                                        else
                                                        {
                                                            fin.Add(new Segment(st, ex, SegmentType.Straight, null));
                                                        }
                                                    }
                                                }
                                            }





                                        }


                                        // Any step that touches an inside point is a straight cut
                                        // through the polygon's interior.
                                        if (loc1 == PointLocation.inside && loc2 == PointLocation.inside)
                                        {
                                            fin.Add(new Segment(st, ex, SegmentType.Straight, null));
                                        }

                                        if (loc1 == PointLocation.inside && loc2 == PointLocation.onside)
                                        {
                                            fin.Add(new Segment(st, ex, SegmentType.Straight, null));
                                        }

                                        if (loc1 == PointLocation.onside && loc2 == PointLocation.inside)
                                        {
                                            fin.Add(new Segment(st, ex, SegmentType.Straight, null));
                                        }
                                    }
                                    // The end of this step becomes the start of the next; it is
                                    // cloned so later edits to one segment's point cannot alter
                                    // the next.
                                    st = ex.Clone();
                                }
                            }

                            // A cell is rejected if any of its arcs spans more than 90 plus the
                            // ZeroAngle tolerance.
                            bool btest = true;
                            foreach (Segment sg in fin)
                            {
                                if (sg.Type == SegmentType.CircleArc)
                                {
                                    if (sg.TotalAngle > 90 + GeometricParameters.ZeroAngle)
                                    {
                                        btest = false;
                                        break;
                                    }
                                }
                            }


                            // A single segment cannot bound an area, so at least two are required.
                            // Every emitted cell takes the source polygon's material index.
                            if (btest && fin.Count >= 2)
                            {
                                divided_polygons.Add(new Polygon(fin, CLPol.MaterialIndex, PolygonType.Normal));
                            }
                        }
                    }
                }
            }
            return divided_polygons;
        }

        //----------------------------------------------------------------
        //--            Basic Methods                   ------------------
        //----------------------------------------------------------------

        public static List<Segment> PointOnSegment(CurviLinearPolygon CLPol, Point p)
        {
            // Returns every boundary piece that p lies on, checked in the order left, right,
            // bottom, top. A point at a corner of the quadrilateral can appear in more than one of
            // them. An empty list means p is off the boundary.
            List<Segment> segs = new List<Segment>();
            if (CLPol.LeftSegment.PointOnSegment(p))
            {
                segs.Add(CLPol.LeftSegment);
            }
            if (CLPol.RightSegment.PointOnSegment(p))
            {
                segs.Add(CLPol.RightSegment);
            }


            // The bottom and top pieces are rebuilt from the corners on each call as straight
            // segments, running Point1 to Point2 and Point4 to Point3.
            Segment segbottom = new Segment(CLPol.Point1, CLPol.Point2, SegmentType.Straight, null);
            if (segbottom.PointOnSegment(p))
            {
                segs.Add(segbottom);
            }
            Segment segtop = new Segment(CLPol.Point4, CLPol.Point3, SegmentType.Straight, null);
            if (segtop.PointOnSegment(p))
            {
                segs.Add(segtop);
            }

            return segs;
        }

        /// <summary>
        /// Points on any of the four sides count as inside. Otherwise the result combines the test
        /// against the straight quadrilateral with the tests against each arc region, according to
        /// D5 for the left side and D6 for the right side.
        /// </summary>
        public static bool PointInsideCLPolygon(CurviLinearPolygon CLPol, Point p)
        {
            if (CLPol.LeftSegment.PointOnSegment(p))
            {
                return true;
            }
            if (CLPol.RightSegment.PointOnSegment(p))
            {
                return true;
            }
            Segment segbottom = new Segment(CLPol.Point1, CLPol.Point2, SegmentType.Straight, null);
            if (segbottom.PointOnSegment(p))
            {
                return true;
            }
            Segment segtop = new Segment(CLPol.Point4, CLPol.Point3, SegmentType.Straight, null);
            if (segtop.PointOnSegment(p))
            {
                return true;
            }


            bool b_s = false;
            // The straight quadrilateral through the four corners is the base shape that the
            // curved sides add to or cut from.
            b_s = Tools.PointInsideStraightPolygon(new List<Point> { CLPol.Point1, CLPol.Point2, CLPol.Point3, CLPol.Point4 }, p);

            // An arc test is made only for a curved side; for a straight side the flag stays
            // false, so that side cannot change the result.
            bool b_l = false;
            if (CLPol.LeftSideCurved)
            {
                b_l = Tools.PointInsideArcSegment(CLPol.LeftSegment, p);
            }
            bool b_r = false;
            if (CLPol.RightSideCurved)
            {
                b_r = Tools.PointInsideArcSegment(CLPol.RightSegment, p);
            }

            // A value of 0 ignores that side's arc region, 1 adds it to the quadrilateral, and -1
            // removes it. For example, with D5 = -1 and D6 = 0, a point inside the quadrilateral
            // but also inside the left arc region is outside.
            if (CLPol.D5 == 0 && CLPol.D6 == 0)
            {
                return b_s;
            }
            else if (CLPol.D5 == 1 && CLPol.D6 == 0)
            {
                return b_s || b_l;
            }
            else if (CLPol.D5 == -1 && CLPol.D6 == 0)
            {
                return b_s && !b_l;
            }
            else if (CLPol.D6 == 1 && CLPol.D5 == 0)
            {
                return b_s || b_r;
            }
            else if (CLPol.D6 == -1 && CLPol.D5 == 0)
            {
                return b_s && !b_r;
            }
            else if (CLPol.D5 == 1 && CLPol.D6 == 1)
            {
                return b_s || b_l || b_r;
            }
            else if (CLPol.D5 == -1 && CLPol.D6 == -1)
            {
                return b_s && !b_l && !b_r;
            }
            else if (CLPol.D5 == -1 && CLPol.D6 == 1)
            {
                // With the left arc removed and the right arc added, a point in both arc regions
                // is rejected. Otherwise a point in the quadrilateral is inside unless the left
                // arc holds it, and a point outside the quadrilateral is inside only if the right
                // arc holds it.
                if (b_l && b_r)
                {
                    return false;
                }
                else
                {
                    if (b_s)
                    {
                        return !b_l;
                    }
                    else
                    {
                        return b_r;
                    }
                }
            }
            else if (CLPol.D5 == 1 && CLPol.D6 == -1)
            {
                // Mirror of the previous case, with the right arc removed and the left arc added.
                if (b_r && b_l)
                {
                    return false;
                }
                else
                {
                    if (b_s)
                    {
                        return !b_r;
                    }
                    else
                    {
                        return b_l;
                    }
                }
            }
            else if (CLPol.D5 == 1 && CLPol.D6 == 1)
            {
                return true;
            }
            // Any D5 or D6 value other than -1, 0 or 1 leaves the point outside.
            return false;
        }

        /// <summary>
        /// Intersects seg with the bottom, top, left and right boundary pieces in that order. It
        /// returns true when at least one crossing was found and records each boundary piece that
        /// produced one.
        /// </summary>
        public static bool FindInterSections(CurviLinearPolygon CLPol, Segment seg, out Point p1, out Point p2, out List<Segment> withSegments)
        {
            p1 = null;
            p2 = null;
            withSegments = new List<Segment>();
            Point t1;
            Point t2;
            bool tangents, coincident;

            // The first accepted crossing goes to p1 and later ones go to p2. If more than two
            // pieces produce a crossing, each later one replaces p2.
            Segment segbottom = new Segment(CLPol.Point1, CLPol.Point2, SegmentType.Straight, null);
            if (Tools.GeneralSegmentIntersection(segbottom, seg, out t1, out t2, out tangents, out coincident))
            {
                // From each boundary piece at most one point is taken: t1 if it qualifies,
                // otherwise t2. Tangent contacts and points equal to either end of seg are
                // skipped. The coincident flag is not consulted.
                if (t1 != null && !tangents && (!t1.Equals(seg.P1) && !t1.Equals(seg.P2)))
                {
                    withSegments.Add(segbottom);
                    if (p1 == null)
                    {
                        p1 = t1;
                    }
                    else
                    {
                        p2 = t1;
                    }
                }
                else if (t2 != null && !tangents && (!t2.Equals(seg.P1) && !t2.Equals(seg.P2)))
                {
                    withSegments.Add(segbottom);
                    if (p1 == null)
                    {
                        p1 = t2;
                    }
                    else
                    {
                        p2 = t2;
                    }
                }
            }

            Segment segtop = new Segment(CLPol.Point4, CLPol.Point3, SegmentType.Straight, null);
            if (Tools.GeneralSegmentIntersection(segtop, seg, out t1, out t2, out tangents, out coincident))
            {
                if (t1 != null && !tangents && (!t1.Equals(seg.P1) && !t1.Equals(seg.P2)))
                {
                    withSegments.Add(segtop);
                    if (p1 == null)
                    {
                        p1 = t1;
                    }
                    else
                    {
                        p2 = t1;
                    }
                }
                else if (t2 != null && !tangents && (!t2.Equals(seg.P1) && !t2.Equals(seg.P2)))
                {
                    withSegments.Add(segtop);
                    if (p1 == null)
                    {
                        p1 = t2;
                    }
                    else
                    {
                        p2 = t2;
                    }
                }
            }

            // The left and right pieces are the polygon's own segments, which may be arcs, so
            // GeneralSegmentIntersection can report two points for them.
            if (Tools.GeneralSegmentIntersection(CLPol.LeftSegment, seg, out t1, out t2, out tangents, out coincident))
            {
                if (t1 != null && !tangents && (!t1.Equals(seg.P1) && !t1.Equals(seg.P2)))
                {
                    withSegments.Add(CLPol.LeftSegment);
                    if (p1 == null)
                    {
                        p1 = t1;
                    }
                    else
                    {
                        p2 = t1;
                    }
                }
                else if (t2 != null && !tangents && (!t2.Equals(seg.P1) && !t2.Equals(seg.P2)))
                {
                    withSegments.Add(CLPol.LeftSegment);
                    if (p1 == null)
                    {
                        p1 = t2;
                    }
                    else
                    {
                        p2 = t2;
                    }
                }
            }

            if (Tools.GeneralSegmentIntersection(CLPol.RightSegment, seg, out t1, out t2, out tangents, out coincident))
            {
                if (t1 != null && !tangents && (!t1.Equals(seg.P1) && !t1.Equals(seg.P2)))
                {
                    withSegments.Add(CLPol.RightSegment);
                    if (p1 == null)
                    {
                        p1 = t1;
                    }
                    else
                    {
                        p2 = t1;
                    }
                }
                else if (t2 != null && !tangents && (!t2.Equals(seg.P1) && !t2.Equals(seg.P2)))
                {
                    withSegments.Add(CLPol.RightSegment);
                    if (p1 == null)
                    {
                        p1 = t2;
                    }
                    else
                    {
                        p2 = t2;
                    }
                }
            }

            // True when either output point is set. Callers still check p1 and p2 individually,
            // because p2 stays null when only one crossing was accepted.
            return p1 != null || p2 != null;
        }
    }
}
