/*
 * Computes, for one curvilinear polygon, closed-form area integrals of 1, y, y², y³, y⁴ and of x,
 * x·y, x·y², x·y³, which StressResultants combines with the stress coefficients b0..b3 to get
 * axial force and moments. The straight-sided quadrilateral between heights y1 and y3 is
 * integrated first. When a side is curved, the strip between that straight side and its circular
 * arc is added. Background polygons have every result negated. The polygon's flags and its
 * Integrations array let terms computed on an earlier call be reused instead of recomputed. The
 * private sqrt and pow helpers clamp negative radicands and shortcut common exponents.
 */
using System;
using Geometry;

namespace SectionAnalysis
{
    /// <summary>
    /// Enumerator for types of stress strain curve segments.
    /// </summary>
    [Serializable]
    public enum StressStrainSegmentType
    {
        /// <summary>
        /// Stress is independent of strain.
        /// </summary>
        Constant,

        /// <summary>
        /// Stress is linearly dependent to strain.
        /// </summary>
        Linear,

        /// <summary>
        /// Stress is a quadratic function of strain.
        /// </summary>
        Quadratic,

        /// <summary>
        /// Stress is a cubic function of strain.
        /// </summary>
        Cubic
    }

    public class Integrator
    {
        /// <summary>
        /// Incremented on every call to I, including calls that return early for a zero-height
        /// polygon; being static, it counts calls from all callers together.
        /// </summary>
        public static int counter = 0;

        /// <summary>
        /// Returns a 2×5 array: row 0 holds ∫y^n dA for n = 0..4 and row 1 holds ∫x·y^n dA for n =
        /// 0..3, while I[1,4] is never assigned and stays zero. With OnlyAxialForce true, only
        /// I[0,0..3] are filled, from computation or cache. This method updates the polygon's
        /// caching flags, but the cache array itself is written by StressResultants.Integrations
        /// from the returned array. Both must therefore happen before the flags are relied on.
        /// </summary>
        public static double[,] I(CurviLinearPolygon CLPol, bool OnlyAxialForce)
        {
           counter++;

            // Every entry starts at zero and the blocks below add to it with +=, so straight-edge
            // and arc contributions accumulate in the same cells.
            double[,] I = new double[2, 5];

            #region Linear terms [ I(0,0), I(0,1), I(0,2), I(0,3), I(0,4) ]

            // Declared as double so that 1 / (n + 2) is floating-point division; with an int n, 1
            // / 2 would truncate to 0.
            double n; // polynomial degree

            // The formulas treat points 1 and 2 as lying at height y1 and points 4 and 3 at height
            // y3; only Point1.y and Point3.y are read.
            double x1 = CLPol.Point1.x;
            double x2 = CLPol.Point2.x;
            double x3 = CLPol.Point3.x;
            double x4 = CLPol.Point4.x;
            double y1 = CLPol.Point1.y;
            double y3 = CLPol.Point3.y;
            // r multiplies every square-root term of the left arc strip and s every one of the
            // right, fixing the arc as x = xcn − r·√(R1² − (y − ycn)²) on the left and x = xcn +
            // s·√(R2² − (y − ycn)²) on the right.
            double r = CLPol.D5;
            double s = CLPol.D6;

            // no segment
            if (y3 == y1)
                return I;

            // y1s and y1s1 (likewise y3s and y3s1) hold the same square; both names are used by
            // the formulas below.
            double y1s = y1 * y1;
            double y3s = y3 * y3;
            // k1 and k2 are the slopes dx/dy of the left edge (Point1 to Point4) and right edge
            // (Point2 to Point3); the y3 == y1 return above keeps the divisor nonzero.
            double k1 = (x4 - x1) / (y3 - y1);
            double k2 = (x3 - x2) / (y3 - y1);
            double k1s = k1 * k1;
            double k2s = k2 * k2;
            double y1s1 = y1 * y1;
            double y3s1 = y3 * y3;
            
            // With these slopes, the quadrilateral's width at height y is (k2 − k1)·y + c, the
            // integrand every straight row-0 term integrates against y^n.
            double c = x2 - k2 * y1 - x1 + k1 * y1;

            // Powers follow this naming: y1s1y1 is y1³, y1s1y1s is y1⁴, y1s1y1s1 is y1⁵ and
            // y1s1y1s1y1 is y1⁶, and likewise for y3.
            double y1s1y1 = y1s1 * y1;
            double y3s1y3 = y3s1 * y3;
            double y3s1y3s = y3s1y3 * y3;
            double y1s1y1s = y1s1y1 * y1;
            double y3s1y3s1 = y3s1y3s * y3;
            double y1s1y1s1 = y1s1y1s * y1;
            double y3s1y3s1y3 = y3s1y3s1 * y3;
            double y1s1y1s1y1 = y1s1y1s1 * y1;
            
            #endregion

            // linear terms
            if (!CLPol.IntegrCalculatedForAxial)
            {				
				// Each I[0,n] equals (k2 − k1)(y3^(n+2) − y1^(n+2))/(n+2) + c(y3^(n+1) −
				// y1^(n+1))/(n+1). For a 3 by 2 rectangle with x1 = x4 = 0, x2 = x3 = 3, y1 = 0
				// and y3 = 2, k1 = k2 = 0 and c = 3. That gives I[0,0] = 3·2 = 6, its area, and
				// I[0,1] = 3·4/2 = 6.
				n = 0; // 1
                I[0, 0] += (1 / (n + 2) * (k2 - k1) * (y3s1 - y1s1) + (1 / (n + 1)) * c *
                               (y3 - y1));
				n = 1; // y
                I[0, 1] += (1 / (n + 2) * (k2 - k1) * (y3s1y3 - y1s1y1) + (1 / (n + 1)) * c * 
                               (y3s1 - y1s1));
				n = 2; // y^2
                I[0, 2] += (1 / (n + 2) * (k2 - k1) * (y3s1y3s - y1s1y1s) +
                    (1 / (n + 1)) * c * (y3s1y3 - y1s1y1));
				n = 3; // y^3
                I[0, 3] += (1 / (n + 2) * (k2 - k1) * (y3s1y3s1 - y1s1y1s1) + (1 / (n + 1)) * c *
						   (y3s1y3s - y1s1y1s));
			}

            // I[0,4] and row 1 serve only the moments. They are skipped on an axial-only call and
            // when an earlier full call already cached them. I[0,4] sits here, not in the axial
            // block, because My_j reads it and Nx_j does not.
            if (!OnlyAxialForce && !CLPol.IntegrCalculatedForAll)
			{
				n = 4; // y^4
                I[0, 4] += (1 / (n + 2) * (k2 - k1) * (y3s1y3s1y3 - y1s1y1s1y1) +
                    (1 / (n + 1)) * c * (y3s1y3s1 - y1s1y1s1));

                #region MOMENTS ABOUT Z
                // Row 1 integrates x·y^n as ∫ y^n·(xR² − xL²)/2 dy, with xR = x2k2y1 + k2·y and xL
                // = x1k1y1 + k1·y. Expanding the squares gives k2sk1s, c1 and c2 as the
                // coefficients of y², y and 1.
                double k2sk1s = 0.5 * (k2s - k1s);  // (k2 * k2 - k1 * k1) / 2;
                double x2k2y1 = x2 - k2 * y1;
                double x1k1y1 = x1 - k1 * y1;

                double c1 = x2k2y1 * k2 - x1k1y1 * k1;
                double c2 = 0.5 * (x2k2y1 * x2k2y1 - x1k1y1 * x1k1y1);

				// Each I[1,n] integrates k2sk1s·y^(n+2) + c1·y^(n+1) + c2·y^n, hence the divisors
				// n+3, n+2 and n+1. For the 3 by 2 rectangle above, k2sk1s = c1 = 0 and c2 =
				// 0.5·(9 − 0) = 4.5. So I[1,0] = 4.5·2 = 9, the area 6 times the centroid x of
				// 1.5.
				n = 0; // 1
                I[1, 0] += (1 / (n + 3) * k2sk1s * (y3s1y3 - y1s1y1) + (1 / (n + 2)) * c1 * 				
							   (y3s1 - y1s1) + (1 / (n + 1)) * c2 * (y3 - y1));
				n = 1; // y
                I[1, 1] += (1 / (n + 3) * k2sk1s * (y3s1y3s - y1s1y1s) + (1 / (n + 2)) * c1 * 				
							   (y3s1y3 - y1s1y1) + (1 / (n + 1)) * c2 * (y3s1 - y1s1));
				n = 2; // y^2
                I[1, 2] += (1 / (n + 3) * k2sk1s * (y3s1y3s1 - y1s1y1s1) + (1 / (n + 2)) * c1 * 
							   (y3s1y3s - y1s1y1s) + (1 / (n + 1)) * c2 * (y3s1y3 - y1s1y1));
				n = 3; // y^3
                I[1, 3] += (1 / (n + 3) * k2sk1s * (y3s1y3s1y3 - y1s1y1s1y1) + (1 / (n + 2)) * c1 *
						   (y3s1y3s1 - y1s1y1s1) + (1 / (n + 1)) * c2 * 				
						   (y3s1y3s - y1s1y1s));
                #endregion
			}

            #region Nonlinear terms - left ARC

            // Adds the signed strip between the straight left edge and the left arc: y^n·(xline −
            // xarc) integrated from y1 to y3, where xline = x1 + k1(y − y1) and xarc = xcn −
            // r·√(R1² − (y − ycn)²). The arc spans the same heights y1 to y3 as the straight edge.
            if (CLPol.LeftSideCurved)
            {
                double xcn = CLPol.LeftArcCenter.x;
                double ycn = CLPol.LeftArcCenter.y;
                double ycn3 = ycn * ycn * ycn;

                // The radius is the distance from the arc centre to Point1, so Point1 lies on the
                // circle.
                double R1 = Tools.DistanceBetweenPoints(CLPol.LeftArcCenter, CLPol.Point1);
                double R1s = R1 * R1;
                double R14 = pow(R1, 4);
                // ASIN1 and ASIN3r are √(R1² − (y − ycn)²) at y1 and y3; ASIN3 keeps the radicand
                // before its root. ATAN1 and ATAN3 equal atan(−(y − ycn)/√(...)) = −asin((y −
                // ycn)/R1), the angle part of the antiderivative of the half-width.
                double ASIN1 = sqrt(R1s - y1s + 2 * ycn * y1 - ycn * ycn); 				// sqrt(R1 * R1 - (y1 - ycn) * (y1 - ycn));
                double ASIN3 = R1s - y3s + 2 * y3 * ycn - ycn * ycn; 					// R1 * R1 - (y3 - ycn) * (y3 - ycn);
                double ATAN1 = Math.Atan((-y1 + ycn) * pow(R1s - y1s + 2 * ycn * y1 - ycn * ycn, -0.5));
                double ASIN1s32 = pow(R1s - y1s + 2 * ycn * y1 - ycn * ycn, 1.5); 		// pow(R1 * R1 - (y1 - ycn) * (y1 - ycn), 1.5);
                double ASIN3s32 = pow(ASIN3, 1.5);
                double ASIN3rm = pow(ASIN3, -0.5);
                double ASIN3r = sqrt(ASIN3);
                double ATAN3 = Math.Atan((-y3 + ycn) * ASIN3rm);

                // Axial arc terms follow the same cache rule as the straight ones. In I[0,0], the
                // r-free part is −xcn(y3 − y1) + x1(y3 − y1) + k1(y3 − y1)²/2, the integral of
                // xline − xcn. The r part is r·[(y − ycn)·√(...)/2 − R1²·ATAN/2] evaluated from y1
                // to y3.
                if (!CLPol.IntegrCalculatedForAxial)
                {
                    // 1
                    I[0, 0] += (-x1 * y1 + k1 * y1s / 2 + xcn * y1 - y1 * r * ASIN1 / 2 + r * ASIN1 * ycn / 2 + r * R1s * ATAN1 / 2 +
                                    x1 * y3 + k1 * y3s / 2 - k1 * y1 * y3 - xcn * y3 + y3 * r * ASIN3r / 2 - r * ASIN3r * ycn / 2 -
                                    r * R1s * ATAN3 / 2);
                    // y
                    I[0, 1] += (r * ASIN1s32 / 3 + y1s * xcn / 2 - r * ycn * ASIN1 * y1 / 2 + r * ASIN1 * ycn * ycn / 2 +
                                    r * ycn * R1s * ATAN1 / 2 + k1 * y1s1y1 / 6 - y1s * x1 / 2 - r * ASIN3s32 / 3 - y3s * xcn / 2 +
                                    r * ycn * ASIN3r * y3 / 2 - r * ASIN3r * ycn * ycn / 2 - r * ycn * R1s * ATAN3 / 2 + k1 * y3s1y3 / 3 +
                                    y3s * x1 / 2 - y3s * k1 * y1 / 2);
                    // y^2
                    I[0, 2] += (-0.4166666666666667 * r * ycn * ASIN3s32 - r * ASIN3r * ycn3 / 2 + r * R14 * ATAN1 / 8 +
                                    r * ASIN1 * ycn3 / 2 + r * y1 * ASIN1s32 / 4 + 0.4166666666666667 * r * ycn * ASIN1s32 -
                                    r * R14 * ATAN3 / 8 - y3s1y3 * k1 * y1 / 3 - r * y3 * ASIN3s32 / 4 + r * R1s * ASIN3r * y3 / 8 -
                                    r * R1s * ASIN3r * ycn / 8 - r * ycn * ycn * R1s * ATAN3 / 2 - r * R1s * ASIN1 * y1 / 8 +
                                    r * R1s * ASIN1 * ycn / 8 - r * ycn * ycn * ASIN1 * y1 / 2 + r * ycn * ycn * R1s * ATAN1 / 2 +
                                    r * ycn * ycn * ASIN3r * y3 / 2 + k1 * y3s1y3s / 4 + y3s1y3 * x1 / 3 - y3s1y3 * xcn / 3 +
                                    k1 * y1s1y1s / 12 - y1s1y1 * x1 / 3 + y1s1y1 * xcn / 3);
                    // y^3
                    I[0, 3] += (-0.13333333333333333 * r * R1s * ASIN3s32 - y3s1y3s * k1 * y1 / 4 - 0.45 * r * ycn * ycn * ASIN3s32 -
                                    r * ASIN3r * pow(ycn, 4) / 2 - r * y3s * ASIN3s32 / 5 + r * ASIN1 * pow(ycn, 4) / 2 +
                                    r * y1s * ASIN1s32 / 5 + 0.45 * r * ycn * ycn * ASIN1s32 + 0.375 * r * ycn * R1s * ASIN3r * y3 -
                                    0.375 * r * ycn * R1s * ASIN1 * y1 + 0.13333333333333333 * r * R1s * ASIN1s32 +
                                    r * ycn3 * R1s * ATAN1 / 2 - 0.35 * r * ycn * y3 * ASIN3s32 - r * ycn3 * ASIN1 * y1 / 2 +
                                    0.35 * r * ycn * y1 * ASIN1s32 + 0.375 * r * R1s * ASIN1 * ycn * ycn - 0.375 * r * R1s * ASIN3r * ycn * ycn +
                                    r * ycn3 * ASIN3r * y3 / 2 - 0.375 * r * ycn * R14 * ATAN3 - r * ycn3 * R1s * ATAN3 / 2 +
                                    0.375 * r * ycn * R14 * ATAN1 + k1 * y1s1y1s1 / 20 - y1s1y1s * x1 / 4 + y1s1y1s * xcn / 4 +
                                    k1 * y3s1y3s1 / 5 + y3s1y3s * x1 / 4 - y3s1y3s * xcn / 4);
                }

				// Row 1 here is ∫ y^n·(xline² − xarc²)/2 dy, the change in the x-moment when the
				// left edge is replaced by the arc. Expanding xarc² gives −2·xcn·r·√(...), so the
				// xcn·r terms of each I[1,n] are exactly xcn times the r terms of I[0,n].
				if (!OnlyAxialForce && !CLPol.IntegrCalculatedForAll)
				{
                	// y^4
                	I[0, 4] += (k1 * y3s1y3s1y3 / 6 + y3s1y3s1 * x1 / 5 - y3s1y3s1 * xcn / 5 + k1 * y1s1y1s1y1 / 30 -
                                y1s1y1s1 * x1 / 5 + y1s1y1s1 * xcn / 5 + r * ASIN1 * pow(ycn, 5) / 2 - y3s1y3s1 * k1 * y1 / 5 -
                                r * ASIN3r * pow(ycn, 5) / 2 - r * y3s1y3 * ASIN3s32 / 6 - 0.4666666666666667 * r * ycn3 * ASIN3s32 +
                                r * y1s1y1 * ASIN1s32 / 6 + 0.4666666666666667 * r * ycn3 * ASIN1s32 - r * pow(R1, 6) * ATAN3 / 16 +
                                r * pow(R1, 6) * ATAN1 / 16 + r * R14 * ASIN1 * ycn / 16 - 0.3 * r * ycn * y3s * ASIN3s32 -
                                0.4 * r * ycn * ycn * y3 * ASIN3s32 - 0.75 * r * R1s * ASIN3r * ycn3 -
                                0.4083333333333333 * r * ycn * R1s * ASIN3s32 - r * R1s * y3 * ASIN3s32 / 8 +
                                0.75 * r * R1s * ASIN1 * ycn3 + 0.4083333333333333 * r * ycn * R1s * ASIN1s32 +
                                r * R1s * y1 * ASIN1s32 / 8 - r * R14 * ASIN1 * y1 / 16 + r * pow(ycn, 4) * ASIN3r * y3 / 2 +
                                0.3 * r * ycn * y1s * ASIN1s32 + 0.4 * r * ycn * ycn * y1 * ASIN1s32 - r * pow(ycn, 4) * ASIN1 * y1 / 2 +
                                0.75 * r * ycn * ycn * R14 * ATAN1 + r * pow(ycn, 4) * R1s * ATAN1 / 2 -
                                0.75 * r * ycn * ycn * R14 * ATAN3 - r * pow(ycn, 4) * R1s * ATAN3 / 2 + r * R14 * ASIN3r * y3 / 16 -
                                r * R14 * ASIN3r * ycn / 16 - 0.75 * r * ycn * ycn * R1s * ASIN1 * y1 +
                                0.75 * r * ycn * ycn * R1s * ASIN3r * y3);

                    // moments about z
                    I[1, 0] += (xcn * r * ASIN1 * ycn / 2 + xcn * r * R1s * ATAN1 / 2 - xcn * r * ASIN1 * y1 / 2 +
                                xcn * r * ASIN3r * y3 / 2 - xcn * r * ASIN3r * ycn / 2 - k1 * x1 * y1 * y3 - xcn * r * R1s * ATAN3 / 2 +
                                xcn * xcn * y1 / 2 - r * r * y1s1y1 / 6 - x1 * x1 * y1 / 2 - k1 * k1 * y1s1y1 / 6 + k1 * k1 * y3s1y3 / 6 +
                                r * r * y3s1y3 / 6 - xcn * xcn * y3 / 2 + x1 * x1 * y3 / 2 + r * r * ycn * y1s / 2 -
                                r * r * ycn * ycn * y1 / 2 + r * r * R1s * y1 / 2 + k1 * x1 * y1s / 2 + r * r * ycn * ycn * y3 / 2 -
                                r * r * ycn * y3s / 2 - r * r * R1s * y3 / 2 + k1 * x1 * y3s / 2 - k1 * k1 * y1 * y3s / 2 +
                                k1 * k1 * y1s * y3 / 2);

                    // The r·r terms come from r²·(R1² − (y − ycn)²), a plain polynomial in y, so
                    // they carry no ASIN or ATAN factor. The x1, k1 and xcn·xcn terms come from
                    // the straight edge and the constant part of the arc.
                    I[1, 1] += (r * r * y3s1y3s / 8 - r * r * y1s1y1s / 8 - k1 * k1 * y1s1y1s / 24 - y1s * x1 * x1 / 4 +
                                y1s * xcn * xcn / 4 + k1 * k1 * y3s1y3s / 8 + y3s * x1 * x1 / 4 - y3s * xcn * xcn / 4 +
                                r * r * y1s * R1s / 4 - xcn * r * ycn * R1s * ATAN3 / 2 + xcn * r * ycn * y3 * ASIN3r / 2 +
                                xcn * r * ycn * R1s * ATAN1 / 2 - xcn * r * ycn * y1 * ASIN1 / 2 - y3s * x1 * k1 * y1 / 2 -
                                xcn * r * ASIN3r * ycn * ycn / 2 + xcn * r * ASIN1 * ycn * ycn / 2 + k1 * y1s1y1 * x1 / 6 +
                                r * r * ycn * y1s1y1 / 3 - r * r * y3s * R1s / 4 - r * r * y1s * ycn * ycn / 4 + y3s * k1 * k1 * y1s / 4 +
                                xcn * r * ASIN1s32 / 3 - k1 * k1 * y3s1y3 * y1 / 3 - xcn * r * ASIN3s32 / 3 + k1 * y3s1y3 * x1 / 3 -
                                r * r * ycn * y3s1y3 / 3 + r * r * y3s * ycn * ycn / 4);

                    // Each further row-1 term integrates one more power of y, so the polynomial
                    // divisors grow; here the y⁵ terms in r·r and k1·k1 appear over 10. The xcn·r
                    // part repeats I[0,2]'s r terms scaled by xcn.
                    I[1, 2] += (-k1 * k1 * y3s1y3s * y1 / 4 + k1 * y3s1y3s * x1 / 4 - r * r * y1s1y1 * ycn * ycn / 6 +
                                r * r * y1s1y1 * R1s / 6 + r * r * ycn * y1s1y1s / 4 + y3s1y3 * k1 * k1 * y1s / 6 -
                                r * r * ycn * y3s1y3s / 4 + r * r * y3s1y3 * ycn * ycn / 6 + k1 * y1s1y1s * x1 / 12 -
                                r * r * y3s1y3 * R1s / 6 + xcn * r * ycn * ycn * R1s * ATAN1 / 2 + xcn * r * ycn * ycn * ASIN3r * y3 / 2 -
                                xcn * r * R1s * ASIN1 * y1 / 8 + xcn * r * R1s * ASIN1 * ycn / 8 - xcn * r * ycn * ycn * ASIN1 * y1 / 2 -
                                xcn * r * R1s * ASIN3r * ycn / 8 + xcn * r * R1s * ASIN3r * y3 / 8 - xcn * r * ycn * ycn * R1s * ATAN3 / 2 +
                                xcn * r * R14 * ATAN1 / 8 - y3s1y3 * x1 * k1 * y1 / 3 - xcn * r * ASIN3r * ycn3 / 2 -
                                0.4166666666666667 * xcn * r * ycn * ASIN3s32 + xcn * r * ASIN1 * ycn3 / 2 +
                                0.4166666666666667 * xcn * r * ycn * ASIN1s32 + xcn * r * y1 * ASIN1s32 / 4 -
                                xcn * r * y3 * ASIN3s32 / 4 - xcn * r * R14 * ATAN3 / 8 + y3s1y3 * x1 * x1 / 6 - y3s1y3 * xcn * xcn / 6 +
                                r * r * y3s1y3s1 / 10 + k1 * k1 * y3s1y3s1 / 10 - r * r * y1s1y1s1 / 10 - y1s1y1 * x1 * x1 / 6 +
                                y1s1y1 * xcn * xcn / 6 - k1 * k1 * y1s1y1s1 / 60);

                    // Reaches y⁶. For example, r·r·(y3⁶ − y1⁶)/12 comes from integrating r²·y²/2
                    // against y³.
                    I[1, 3] += (xcn * r * ASIN1 * pow(ycn, 4) / 2 - xcn * r * y3s * ASIN3s32 / 5 -
                                0.45 * xcn * r * ycn * ycn * ASIN3s32 - xcn * r * ASIN3r * pow(ycn, 4) / 2 -
                                0.13333333333333333 * xcn * r * R1s * ASIN3s32 - y3s1y3s * x1 * k1 * y1 / 4 +
                                0.13333333333333333 * xcn * r * R1s * ASIN1s32 + xcn * r * y1s * ASIN1s32 / 5 +
                                0.45 * xcn * r * ycn * ycn * ASIN1s32 - xcn * r * ycn3 * R1s * ATAN3 / 2 -
                                0.375 * r * ycn * xcn * R14 * ATAN3 - xcn * r * ycn3 * ASIN1 * y1 / 2 +
                                0.35 * r * ycn * xcn * y1 * ASIN1s32 + 0.375 * xcn * r * R1s * ASIN1 * ycn * ycn +
                                xcn * r * ycn3 * R1s * ATAN1 / 2 + xcn * r * ycn3 * ASIN3r * y3 / 2 -
                                0.35 * r * ycn * xcn * y3 * ASIN3s32 + 0.375 * r * ycn * xcn * R14 * ATAN1 -
                                0.375 * xcn * r * R1s * ASIN3r * ycn * ycn - r * r * ycn * y3s1y3s1 / 5 +
                                r * r * y3s1y3s * ycn * ycn / 8 + r * r * ycn * y1s1y1s1 / 5 + r * r * y1s1y1s * R1s / 8 -
                                r * r * y1s1y1s * ycn * ycn / 8 + k1 * y3s1y3s1 * x1 / 5 - k1 * k1 * y3s1y3s1 * y1 / 5 +
                                y3s1y3s * k1 * k1 * y1s / 8 - r * r * y3s1y3s * R1s / 8 + k1 * y1s1y1s1 * x1 / 20 -
                                0.375 * r * ycn * xcn * R1s * ASIN1 * y1 + 0.375 * r * ycn * xcn * R1s * ASIN3r * y3 +
                                k1 * k1 * y3s1y3s1y3 / 12 + y3s1y3s * x1 * x1 / 8 - y3s1y3s * xcn * xcn / 8 + r * r * y3s1y3s1y3 / 12 -
                                k1 * k1 * y1s1y1s1y1 / 120 - y1s1y1s * x1 * x1 / 8 + y1s1y1s * xcn * xcn / 8 -
                                r * r * y1s1y1s1y1 / 12);
				}


            }

            #endregion

            #region Nonlinear terms - right ARC

            // Mirrors the left side with the strip ∫ y^n·(xarc − xline) dy, where xline = x2 +
            // k2(y − y1) and xarc = xcn + s·√(R2² − (y − ycn)²). The radius is the distance from
            // the right centre to Point2.
            if (CLPol.RightSideCurved)
            {
                double xcn = CLPol.RightArcCenter.x;
                double ycn = CLPol.RightArcCenter.y;
                double ycn3 = ycn * ycn * ycn;

                double R2 = Tools.DistanceBetweenPoints(CLPol.RightArcCenter, CLPol.Point2);
                double R2s = R2 * R2;
                double R24 = pow(R2, 4);
                // As on the left, ASIN2, ASIN2s32 and ATAN2 are evaluated at y1, and ASIN3, ASIN3r
                // and ATAN3 at y3.
                double ASIN2 = sqrt(R2s - y1s + 2 * y1 * ycn - ycn * ycn);
                double ASIN3 = R2s - y3s + 2 * y3 * ycn - ycn * ycn;
                double ATAN3 = Math.Atan((-y3 + ycn) * pow(ASIN3, -0.5));
                double ASIN2s32 = pow(R2s - y1s + 2 * y1 * ycn - ycn * ycn, 1.5);
                double ASIN2rm = pow(R2s - y1s + 2 * y1 * ycn - ycn * ycn, -0.5);
                double ASIN3s32 = pow(ASIN3, 1.5);
                double ASIN3r = sqrt(ASIN3);
                double ATAN2 = Math.Atan((-y1 + ycn) * ASIN2rm);
                // Cached like the left axial terms. In I[0,0], the s-free part is xcn(y3 − y1) −
                // x2(y3 − y1) − k2(y3 − y1)²/2, the left expression with the opposite sign.
                if (!CLPol.IntegrCalculatedForAxial)
                {
                    // 1
                    I[0, 0] += (-xcn * y1 - s * ASIN2 * y1 / 2 + s * ASIN2 * ycn / 2 + s * R2s * ATAN2 / 2 + x2 * y1 - k2 * y1s / 2 +
                                    xcn * y3 + s * ASIN3r * y3 / 2 - s * ASIN3r * ycn / 2 - s * R2s * ATAN3 / 2 - x2 * y3 -
                                    k2 * y3s / 2 + k2 * y1 * y3);
                    // y
                    I[0, 1] += (s * ASIN2s32 / 3 - k2 * y1s1y1 / 6 - s * ycn * ASIN2 * y1 / 2 + s * ASIN2 * ycn * ycn / 2 +
                                    s * ycn * R2s * ATAN2 / 2 - y1s * xcn / 2 + y1s * x2 / 2 - s * ASIN3s32 / 3 + y3s * k2 * y1 / 2 +
                                    s * ycn * ASIN3r * y3 / 2 - s * ASIN3r * ycn * ycn / 2 - s * ycn * R2s * ATAN3 / 2 - k2 * y3s1y3 / 3 +
                                    y3s * xcn / 2 - y3s * x2 / 2);
                    // y^2
                    I[0, 2] += (-s * R24 * ATAN3 / 8 + s * ASIN2 * ycn3 / 2 + s * y1 * ASIN2s32 / 4 +
                                    0.4166666666666667 * s * ycn * ASIN2s32 + s * R24 * ATAN2 / 8 + y3s1y3 * k2 * y1 / 3 -
                                    s * y3 * ASIN3s32 / 4 - 0.4166666666666667 * s * ycn * ASIN3s32 - s * ASIN3r * ycn3 / 2 -
                                    k2 * y1s1y1s / 12 - k2 * y3s1y3s / 4 + y3s1y3 * xcn / 3 - y3s1y3 * x2 / 3 - y1s1y1 * xcn / 3 +
                                    y1s1y1 * x2 / 3 + s * ycn * ycn * R2s * ATAN2 / 2 - s * ycn * ycn * ASIN2 * y1 / 2 -
                                    s * R2s * ASIN2 * y1 / 8 + s * R2s * ASIN2 * ycn / 8 + s * R2s * ASIN3r * y3 / 8 -
                                    s * R2s * ASIN3r * ycn / 8 - s * ycn * ycn * R2s * ATAN3 / 2 + s * ycn * ycn * ASIN3r * y3 / 2);
                    // y^3
                    I[0, 3] += (-k2 * y3s1y3s1 / 5 + y3s1y3s * xcn / 4 - y3s1y3s * x2 / 4 - k2 * y1s1y1s1 / 20 -
                                    y1s1y1s * xcn / 4 + y1s1y1s * x2 / 4 + 0.375 * s * ycn * R2s * ASIN3r * y3 -
                                    0.375 * s * ycn * R2s * ASIN2 * y1 + s * ycn3 * ASIN3r * y3 / 2 - 0.35 * s * ycn * y3 * ASIN3s32 -
                                    0.375 * s * ycn * R24 * ATAN3 - s * ycn3 * R2s * ATAN3 / 2 + 0.375 * s * R2s * ASIN2 * ycn * ycn -
                                    s * ycn3 * ASIN2 * y1 / 2 + 0.35 * s * ycn * y1 * ASIN2s32 + 0.375 * s * ycn * R24 * ATAN2 +
                                    s * ycn3 * R2s * ATAN2 / 2 - 0.375 * s * R2s * ASIN3r * ycn * ycn - 0.45 * s * ycn * ycn * ASIN3s32 -
                                    s * ASIN3r * pow(ycn, 4) / 2 - s * y3s * ASIN3s32 / 5 - 0.13333333333333333 * s * R2s * ASIN3s32 +
                                    y3s1y3s * k2 * y1 / 4 + 0.13333333333333333 * s * R2s * ASIN2s32 + s * y1s * ASIN2s32 / 5 +
                                    0.45 * s * ycn * ycn * ASIN2s32 + s * ASIN2 * pow(ycn, 4) / 2);
                }

                // Row 1 here is ∫ y^n·(xarc² − xline²)/2 dy. Since xarc² contains +2·xcn·s·√(...),
                // the xcn·s terms again equal xcn times the s terms of the matching row-0 entry.
                if (!OnlyAxialForce && !CLPol.IntegrCalculatedForAll )
                {	
                	// y^4
                	I[0, 4] += (0.75 * s * ycn * ycn * R2s * ASIN3r * y3 - 0.75 * s * ycn * ycn * R2s * ASIN2 * y1 +
                                    s * pow(R2, 6) * ATAN2 / 16 - s * pow(R2, 6) * ATAN3 / 16 + y3s1y3s1 * k2 * y1 / 5 -
                                    0.4666666666666667 * s * ycn3 * ASIN3s32 - s * y3s1y3 * ASIN3s32 / 6 - s * ASIN3r * pow(ycn, 5) / 2 +
                                    s * y1s1y1 * ASIN2s32 / 6 + s * ASIN2 * pow(ycn, 5) / 2 + 0.4666666666666667 * s * ycn3 * ASIN2s32 -
                                    s * R24 * ASIN2 * y1 / 16 + 0.75 * s * R2s * ASIN2 * ycn3 + s * R24 * ASIN2 * ycn / 16 +
                                    s * R2s * y1 * ASIN2s32 / 8 + 0.4083333333333333 * s * ycn * R2s * ASIN2s32 -
                                    0.75 * s * R2s * ASIN3r * ycn3 - s * R24 * ASIN3r * ycn / 16 + s * R24 * ASIN3r * y3 / 16 -
                                    s * R2s * y3 * ASIN3s32 / 8 - 0.4083333333333333 * s * ycn * R2s * ASIN3s32 +
                                    0.3 * s * ycn * y1s * ASIN2s32 - s * pow(ycn, 4) * ASIN2 * y1 / 2 + 0.4 * s * ycn * ycn * y1 * ASIN2s32 -
                                    0.3 * s * ycn * y3s * ASIN3s32 + s * pow(ycn, 4) * R2s * ATAN2 / 2 + 0.75 * s * ycn * ycn * R24 * ATAN2 +
                                    s * pow(ycn, 4) * ASIN3r * y3 / 2 - 0.4 * s * ycn * ycn * y3 * ASIN3s32 -
                                    0.75 * s * ycn * ycn * R24 * ATAN3 - s * pow(ycn, 4) * R2s * ATAN3 / 2 - k2 * y1s1y1s1y1 / 30 -
                                    y1s1y1s1 * xcn / 5 + y1s1y1s1 * x2 / 5 - k2 * y3s1y3s1y3 / 6 + y3s1y3s1 * xcn / 5 -
                                    y3s1y3s1 * x2 / 5);

                    // moments about z
                    I[1, 0] += (-k2 * x2 * y3s / 2 - k2 * x2 * y1s / 2 + s * s * ycn * ycn * y1 / 2 - s * s * R2s * y1 / 2 -
                                    s * s * ycn * y1s / 2 - s * s * ycn * ycn * y3 / 2 + s * s * ycn * y3s / 2 + s * s * R2s * y3 / 2 +
                                    k2 * k2 * y1 * y3s / 2 - k2 * k2 * y1s * y3 / 2 + xcn * s * R2s * ATAN2 / 2 - xcn * s * ASIN2 * y1 / 2 +
                                    xcn * s * ASIN2 * ycn / 2 + xcn * s * ASIN3r * y3 / 2 - xcn * xcn * y1 / 2 + s * s * y1s1y1 / 6 +
                                    x2 * x2 * y1 / 2 + k2 * k2 * y1s1y1 / 6 - x2 * x2 * y3 / 2 + xcn * xcn * y3 / 2 - s * s * y3s1y3 / 6 -
                                    k2 * k2 * y3s1y3 / 6 - xcn * s * R2s * ATAN3 / 2 + k2 * x2 * y1 * y3 - xcn * s * ASIN3r * ycn / 2);

                    // The s·s terms come from s²·(R2² − (y − ycn)²), a polynomial, so none of them
                    // carries an ASIN or ATAN factor.
                    I[1, 1] += (-s * xcn * ycn * ASIN2 * y1 / 2 + s * xcn * ycn * R2s * ATAN2 / 2 - s * xcn * ycn * R2s * ATAN3 / 2 +
                                    s * xcn * ycn * ASIN3r * y3 / 2 + s * s * y3s * R2s / 4 - k2 * y3s1y3 * x2 / 3 - k2 * y1s1y1 * x2 / 6 +
                                    xcn * s * ASIN2s32 / 3 + s * s * y1s * ycn * ycn / 4 - s * s * y1s * R2s / 4 - s * s * y1s1y1 * ycn / 3 +
                                    s * s * y3s1y3 * ycn / 3 - xcn * s * ASIN3s32 / 3 - s * s * y3s * ycn * ycn / 4 +
                                    k2 * k2 * y3s1y3 * y1 / 3 - y3s * k2 * k2 * y1s / 4 + s * s * y1s1y1s / 8 + y3s * xcn * xcn / 4 -
                                    y3s * x2 * x2 / 4 - k2 * k2 * y3s1y3s / 8 + k2 * k2 * y1s1y1s / 24 - y1s * xcn * xcn / 4 +
                                    y1s * x2 * x2 / 4 - s * s * y3s1y3s / 8 + y3s * x2 * k2 * y1 / 2 + xcn * s * ASIN2 * ycn * ycn / 2 -
                                    xcn * s * ASIN3r * ycn * ycn / 2);

                    // Terms in x2·x2, xcn·xcn and k2·k2 come from the straight edge and the arc's
                    // constant xcn part. Integrated against y², they appear over 6, 10 and 60.
                    I[1, 2] += (-y3s1y3 * k2 * k2 * y1s / 6 - s * s * y1s1y1 * R2s / 6 - s * s * y1s1y1s * ycn / 4 +
                                    s * s * y1s1y1 * ycn * ycn / 6 - k2 * y1s1y1s * x2 / 12 + s * s * y3s1y3s * ycn / 4 -
                                    s * s * y3s1y3 * ycn * ycn / 6 + s * s * y3s1y3 * R2s / 6 + k2 * k2 * y3s1y3s * y1 / 4 -
                                    s * xcn * ycn * ycn * R2s * ATAN3 / 2 - s * xcn * ycn * ycn * ASIN2 * y1 / 2 +
                                    s * xcn * R2s * ASIN3r * y3 / 8 - s * xcn * R2s * ASIN3r * ycn / 8 + s * xcn * ycn * ycn * ASIN3r * y3 / 2 +
                                    s * xcn * ycn * ycn * R2s * ATAN2 / 2 - s * xcn * R2s * ASIN2 * y1 / 8 + s * xcn * R2s * ASIN2 * ycn / 8 +
                                    s * xcn * ASIN2 * ycn3 / 2 - s * xcn * y3 * ASIN3s32 / 4 - 0.4166666666666667 * s * xcn * ycn * ASIN3s32 +
                                    y3s1y3 * x2 * k2 * y1 / 3 - s * xcn * ASIN3r * ycn3 / 2 + s * xcn * R24 * ATAN2 / 8 -
                                    s * xcn * R24 * ATAN3 / 8 + s * xcn * y1 * ASIN2s32 / 4 + 0.4166666666666667 * s * xcn * ycn * ASIN2s32 -
                                    k2 * y3s1y3s * x2 / 4 + s * s * y1s1y1s1 / 10 + y3s1y3 * xcn * xcn / 6 - y3s1y3 * x2 * x2 / 6 -
                                    k2 * k2 * y3s1y3s1 / 10 + k2 * k2 * y1s1y1s1 / 60 - y1s1y1 * xcn * xcn / 6 + y1s1y1 * x2 * x2 / 6 -
                                    s * s * y3s1y3s1 / 10);

                    // Reaches y⁶. For example, −s·s·(y3⁶ − y1⁶)/12 comes from −s²·y²/2 integrated
                    // against y³; the left block has the same term with a plus sign.
                    I[1, 3] += (-0.375 * s * xcn * R2s * ASIN3r * ycn * ycn - 0.375 * s * xcn * ycn * R24 * ATAN3 -
                                    s * xcn * ycn3 * R2s * ATAN3 / 2 + 0.35 * s * xcn * ycn * y1 * ASIN2s32 -
                                    s * xcn * ycn3 * ASIN2 * y1 / 2 + 0.375 * s * xcn * R2s * ASIN2 * ycn * ycn +
                                    s * xcn * ycn3 * R2s * ATAN2 / 2 + 0.375 * s * xcn * ycn * R24 * ATAN2 -
                                    0.35 * s * xcn * ycn * y3 * ASIN3s32 + s * xcn * ycn3 * ASIN3r * y3 / 2 +
                                    0.375 * s * xcn * ycn * R2s * ASIN3r * y3 - 0.375 * s * xcn * ycn * R2s * ASIN2 * y1 +
                                    0.45 * s * xcn * ycn * ycn * ASIN2s32 - 0.13333333333333333 * s * xcn * R2s * ASIN3s32 +
                                    y3s1y3s * x2 * k2 * y1 / 4 + s * xcn * y1s * ASIN2s32 / 5 - s * xcn * y3s * ASIN3s32 / 5 -
                                    0.45 * s * xcn * ycn * ycn * ASIN3s32 - s * xcn * ASIN3r * pow(ycn, 4) / 2 +
                                    s * xcn * ASIN2 * pow(ycn, 4) / 2 + 0.13333333333333333 * s * xcn * R2s * ASIN2s32 +
                                    s * s * y3s1y3s1 * ycn / 5 - s * s * y1s1y1s * R2s / 8 - s * s * y1s1y1s1 * ycn / 5 +
                                    s * s * y1s1y1s * ycn * ycn / 8 - k2 * y1s1y1s1 * x2 / 20 + s * s * y3s1y3s * R2s / 8 -
                                    y3s1y3s * k2 * k2 * y1s / 8 + k2 * k2 * y3s1y3s1 * y1 / 5 - k2 * y3s1y3s1 * x2 / 5 -
                                    s * s * y3s1y3s * ycn * ycn / 8 - s * s * y3s1y3s1y3 / 12 + s * s * y1s1y1s1y1 / 12 -
                                    k2 * k2 * y3s1y3s1y3 / 12 + y3s1y3s * xcn * xcn / 8 - y3s1y3s * x2 * x2 / 8 +
                                    k2 * k2 * y1s1y1s1y1 / 120 - y1s1y1s * xcn * xcn / 8 + y1s1y1s * x2 * x2 / 8);
				}

            }

            #endregion

            // A background polygon gets all ten entries negated, so it enters any sum of polygon
            // integrals with the opposite sign. This runs before cached values are copied in, and
            // those were stored already negated, so a reused entry is never flipped twice.
            if (CLPol.IsBackground)
            {
                // j and k start at 1, so the array is indexed with j − 1 and k − 1 to cover rows
                // 0..1 and columns 0..4.
                for (int j = 1; j <= 2; j++)
                {
                    for (int k = 1; k <= 5; k++)
                    {
                        I[j - 1, k - 1] = -I[j - 1, k - 1];
                    }
                }
            }

            // Remember for possible repeated use
            if (CLPol.IntegrCalculatedForAxial)
            {
                // The axial entries were left at zero above, so they are filled from the values
                // StressResultants.Integrations stored after an earlier call.
                I[0, 0] = CLPol.Integrations[0, 0];
                I[0, 1] = CLPol.Integrations[0, 1];
                I[0, 2] = CLPol.Integrations[0, 2];
                I[0, 3] = CLPol.Integrations[0, 3];
            }
            // This copy needs a full call; an axial-only call leaves I[0,4] and row 1 at zero even
            // when they are cached.
            if (!OnlyAxialForce && CLPol.IntegrCalculatedForAll)
            {
                // The moment integrals were skipped as well, so they are copied back from the
                // cache.
                I[0, 4] = CLPol.Integrations[0, 4];
                I[1, 0] = CLPol.Integrations[1, 0];
                I[1, 1] = CLPol.Integrations[1, 1];
                I[1, 2] = CLPol.Integrations[1, 2];
                I[1, 3] = CLPol.Integrations[1, 3];
            }
            // The axial flag is always set, while the full flag follows this call's mode. An
            // axial-only call therefore resets IntegrCalculatedForAll to false, and the next full
            // call recomputes the moment terms. A zero-height polygon returns before this point
            // and sets neither flag.
            CLPol.IntegrCalculatedForAxial = true;
            CLPol.IntegrCalculatedForAll = !OnlyAxialForce;

            return I; //  return array

        }

        /// <summary>
        /// Returns 0 instead of NaN for a negative argument, so a radicand R² − (y − ycn)² that
        /// comes out below zero contributes nothing.
        /// </summary>
        static private double sqrt(double x)
        {
            if (x < 0)
                return 0;
            else
                return Math.Sqrt(x);
        }

        /// <summary>
        /// Exponents 2 through 7 use repeated multiplication, and 0.5, 1.5, −0.5 and −1.5 go
        /// through the clamped sqrt above. Any other exponent falls back to Math.Pow, so pow(x,
        /// 1.5) of a negative x gives 0 rather than NaN.
        /// </summary>
        static private double pow(double a, double b)
        {
            // The comparisons are exact, so only these literal exponents take a fast path; for
            // example, pow(R1, 4) becomes R1·R1·R1·R1.
            if (b == 2)
                return a * a;
            else if (b == 3)
                return a * a * a;
            else if (b == 4)
                return a * a * a * a;
            else if (b == 5)
                return a * a * a * a * a;
            else if (b == 6)
                return a * a * a * a * a * a;
            else if (b == 7)
                return a * a * a * a * a * a * a;
            else if (b == 0.5)
                return sqrt(a);
            else if (b == 1.5)
                return sqrt(a * a * a);
            else if (b == -0.5)
                return 1 / sqrt(a);
            else if (b == -1.5)
                return 1 / sqrt(a * a * a);
            else
                return Math.Pow(a, b);
        }
        
    }

}
