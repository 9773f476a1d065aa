using System;
using System.Collections.Generic;
using System.Linq;
using Geometry;

namespace SectionAnalysis
{
    /// <summary>
    /// Piecewise stress-strain law of one material, plus cached stress extremes that the solver
    /// fills in through FindMaxMinStresses and that Clone copies along.
    /// </summary>
    [Serializable]
    public class Material
    {
        #region Fields
        public string name;
        public MaterialType Type = MaterialType.Other;
        public List<StressStrainSegment> StressStrainCurve = new List<StressStrainSegment>();

        /// <summary>
        /// This only affects whether the stress-strain segments have to cover tensile, compression or both strains 
        /// </summary>
        public bool AllowStrainsOutsideCurve = true;

        /// <summary>
        /// Copied by Clone but not read anywhere in this class; its meaning is set by the code that
        /// reads it.
        /// </summary>
        public double eyd_Reinforcement = 0;

        /// <summary>
        /// It affects the way the material behaves outside the strain interval covered by the "StressStrainCurve".
        /// 
        /// If "_confined" is set to "true", whenever an eccentric force leads to singularities, these are solved by setting
        /// the tangent modulus to zero for strains outside the specified strain limits of the stress-strain curve.
        /// 
        /// If "_confined" is set to "false", the sectional properties are altered in such a way that the singularities are
        /// solved without much impact in the sectional response (effective degree of articulation is reduced).
        /// </summary>
        public bool confined = false;

        /// <summary>
        /// Plain stored value. Nothing in this class reads it, and Clone copies it.
        /// </summary>
        public double fc=0;

        public double fyd=0;
        /// <summary>
        /// These four fields hold the output of the parameterless FindMaxMinStresses. They keep
        /// their old values until that method is called again, so they go stale whenever
        /// StressStrainCurve is edited.
        /// </summary>
        internal double MaxStress;
        internal double MaxStress_Strain;
        internal double MinStress;
        internal double MinStress_Strain;
        #endregion

        #region Enums
        public enum MaterialType { Concrete, Reinforcement, Other };
        #endregion

        #region Methods
        /// <summary>
        /// Find the stress value of the material for a given strain "e".
        /// 
        /// It can be useful to call this function rather than
        /// looping across the "StressStrainCurve" and find the stress by yourself, because this handles all the types of
        /// "StressStrainSegment" consistently.
        /// 
        /// If no stress-strain segment covers a given "e", zero is returned. For instance, this can happen if "e" is greater
        /// than 0.35 for a concrete.
        /// </summary>
        /// <param name="e">Strain which stress is to be returned.</param>
        /// <returns></returns>
        public double FindStressAtStrain(double e)
        {
            // The dummy-segment flag is thrown away here. Callers that need to tell solver-made
            // segments apart should use the two-argument overload.
            bool onDummySegment;
            return FindStressAtStrain(e, out onDummySegment);
        }

        /// <summary>
        /// Find the stress value of the material for a given strain "e".
        /// 
        /// It can be useful to call this function rather than
        /// looping across the "StressStrainCurve" and find the stress by yourself, because this handles all the types of
        /// "StressStrainSegment" consistently.
        /// 
        /// If no stress-strain segment covers a given "e", zero is returned. For instance, this can happen if "e" is greater
        /// than 0.35 for a concrete.
        /// </summary>
        /// <param name="e">Strain which stress is to be returned.</param>
        /// <param name="onDummySegment">Flag to return true if strain is on seguments created by the solver to avoid singular sectional stiffness.</param>
        /// <returns></returns>
        public double FindStressAtStrain(double e, out bool onDummySegment)
        {
            onDummySegment = false;
            foreach (StressStrainSegment segment in this.StressStrainCurve)
            {
                // Both ends are inclusive, so a strain that sits exactly on a boundary shared by
                // two segments is evaluated with the earlier segment in list order. Reordering
                // StressStrainCurve can therefore change the result at breakpoints.
                if (segment.eStart <= e && e <= segment.eEnd)
                {
                    // The flag is set before the type dispatch. It stays true even if the segment
                    // type matches none of the branches and the loop moves on.
                    if (segment.dummyHardStiffness || segment.dummyZeroStress)
                    {
                        onDummySegment = true;
                    }
                    
                    if (segment.Type == StressStrainSegmentType.Constant)
                    {
                        return segment.sStart;
                    }
                    else if (segment.Type == StressStrainSegmentType.Linear)
                    {
                        double aux1, aux2;
                        // FitToLinearCurve returns (slope, intercept) in that order, as the
                        // evaluation on the next line shows. FindPostiveElasticityModulus relies
                        // on the same order.
                        Tools.FitToLinearCurve(segment.eStart, segment.sStart, segment.eEnd, segment.sEnd, out aux1, out aux2);
                        return aux1 * e + aux2;
                    }
                    else if (segment.Type == StressStrainSegmentType.Quadratic)
                    {
                        double aux1, aux2, aux3;
                        // Here the outputs come back highest power first, as (e², e, 1).
                        // Get_a_coefficients receives the same call in reverse order to store a0
                        // as the constant term.
                        Tools.FitToQuadraticCurve(segment.eStart, segment.sStart, segment.eEnd, segment.sEnd, segment.e3, segment.s3, out aux1, out aux2, out aux3);
                        return aux1 * e * e + aux2 * e + aux3;
                    }
                    else if (segment.Type == StressStrainSegmentType.Cubic)
                    {
                        double aux1, aux2, aux3, aux4;
                        // Cubic outputs also come back highest power first: (e³, e², e, 1).
                        Tools.FitToCubicCurve(segment.eStart, segment.sStart, segment.eEnd, segment.sEnd, segment.e3, segment.s3, segment.e4, segment.s4, out aux1, out aux2, out aux3, out aux4);
                        return aux1 * e * e * e + aux2 * e * e + aux3 * e + aux4;
                    }
                }
            }
            // Returns zero both when no segment covers e and when the covering segment has a type
            // none of the branches handle.
            return 0;
        }

        /// <summary>
        /// This function is called from inside the solver. You probably never have to call it yourself.
        /// 
        /// Finds the stress and strain values where the maximum and minimum stresses are found to occur.
        /// </summary>
        internal void FindMaxMinStresses()
        {
            // Starting at the opposite extremes means the first candidate overwrites both. If the
            // curve has two or fewer segments, the loop skips them all and these sentinels are
            // what gets left behind.
            MaxStress = double.MinValue;
            MinStress = double.MaxValue;
            MaxStress_Strain = 0;
            MinStress_Strain = 0;
            int i = 0;
            foreach (StressStrainSegment s in StressStrainCurve)
            {
                // Only interior segments are considered, so index 0 and Count-1 never contribute,
                // whatever their values.
                if (i <= 0 || i >= StressStrainCurve.Count - 1) { i++; continue; }// The first and last segments might be artificial segements (when using eccentric forces, anyways). Do not take them into consideration.
                // Verify maximum and minimum stresses at the lower and upper bounds of each stress-strain segmen
                if (s.sStart > MaxStress)
                {
                    MaxStress = s.sStart;
                    MaxStress_Strain = s.eStart;
                }
                if (s.sEnd > MaxStress)
                {
                    MaxStress = s.sEnd;
                    MaxStress_Strain = s.eEnd;
                }
                if (s.sStart < MinStress)
                {
                    MinStress = s.sStart;
                    MinStress_Strain = s.eStart;
                }
                if (s.sEnd < MinStress)
                {
                    MinStress = s.sEnd;
                    MinStress_Strain = s.eEnd;
                }
                if (s.Type == StressStrainSegmentType.Quadratic)
                {
                    double a2, a1, a0;
                    Tools.FitToQuadraticCurve(s.eStart, s.sStart, s.eEnd, s.sEnd, s.e3, s.s3, out a2, out a1, out a0);
                    // Vertex of a2·e² + a1·e + a0. If a2 is 0 the division yields ±Infinity or
                    // NaN, and the range test below then rejects it.
                    double straintWhereExtremeOccurs = (-a1) / (2 * a2);
                    if ((straintWhereExtremeOccurs >= s.eStart) && (straintWhereExtremeOccurs <= s.eEnd))
                    {
                        double curStress = a2 * straintWhereExtremeOccurs * straintWhereExtremeOccurs + a1 * straintWhereExtremeOccurs + a0;
                        if (curStress > MaxStress)
                        {
                            MaxStress = curStress;
                            MaxStress_Strain = straintWhereExtremeOccurs;
                        }
                        if (curStress < MinStress)
                        {
                            MinStress = curStress;
                            MinStress_Strain = straintWhereExtremeOccurs;
                        }
                    }
                }
                else if (s.Type == StressStrainSegmentType.Cubic)
                {
                    double a3, a2, a1, a0;
                    Tools.FitToCubicCurve(s.eStart, s.sStart, s.eEnd, s.sEnd, s.e3, s.s3, s.e4, s.s4, out a3, out a2, out a1, out a0);

                    // Find the strain s where the minimum or maximum streses occur, solving:
                    // 3*A^3 e^2 + 2*B*e + C = 0
                    double delta = 4 * a2 * a2 - 12 * a3 * a1;//b^{2}-4ac
                    // Exact floating-point equality, so a nearly repeated root usually ends up in
                    // the delta > 0 branch. When delta < 0 the slope never changes sign, and the
                    // segment ends already checked above hold the extremes.
                    if (delta == 0)
                    {
                        double straintWhereExtremeOccurs = -a2 / (3 * a3);
                        double curStress = a3 * straintWhereExtremeOccurs * straintWhereExtremeOccurs * straintWhereExtremeOccurs + a2 * straintWhereExtremeOccurs * straintWhereExtremeOccurs + a1 * straintWhereExtremeOccurs + a0;
                        if ((straintWhereExtremeOccurs >= s.eStart) && (straintWhereExtremeOccurs <= s.eEnd))
                        {
                            if (curStress > MaxStress)
                            {
                                MaxStress = curStress;
                                MaxStress_Strain = straintWhereExtremeOccurs;
                            }
                            if (curStress < MinStress)
                            {
                                MinStress = curStress;
                                MinStress_Strain = straintWhereExtremeOccurs;
                            }
                        }
                    }
                    else if (delta > 0)
                    {
                        // First of the two derivative roots, (−2·a2 ± √delta) / (6·a3). Each root
                        // is kept only if it lies inside [eStart, eEnd].
                        double straintWhereExtremeOccurs = (-2 * a2 + Math.Sqrt(delta)) / (6 * a3);
                        double curStress = a3 * straintWhereExtremeOccurs * straintWhereExtremeOccurs * straintWhereExtremeOccurs + a2 * straintWhereExtremeOccurs * straintWhereExtremeOccurs + a1 * straintWhereExtremeOccurs + a0;
                        if ((straintWhereExtremeOccurs >= s.eStart) && (straintWhereExtremeOccurs <= s.eEnd))
                        {
                            if (curStress > MaxStress)
                            {
                                MaxStress = curStress;
                                MaxStress_Strain = straintWhereExtremeOccurs;
                            }
                            if (curStress < MinStress)
                            {
                                MinStress = curStress;
                                MinStress_Strain = straintWhereExtremeOccurs;
                            }
                        }

                        straintWhereExtremeOccurs = (-2 * a2 - Math.Sqrt(delta)) / (6 * a3);
                        curStress = a3 * straintWhereExtremeOccurs * straintWhereExtremeOccurs * straintWhereExtremeOccurs + a2 * straintWhereExtremeOccurs * straintWhereExtremeOccurs + a1 * straintWhereExtremeOccurs + a0;
                        if ((straintWhereExtremeOccurs >= s.eStart) && (straintWhereExtremeOccurs <= s.eEnd))
                        {
                            if (curStress > MaxStress)
                            {
                                MaxStress = curStress;
                                MaxStress_Strain = straintWhereExtremeOccurs;
                            }
                            if (curStress < MinStress)
                            {
                                MinStress = curStress;
                                MinStress_Strain = straintWhereExtremeOccurs;
                            }
                        }
                    }
                }

                i++;
            }
        }

        /// <summary>
        /// This function is called from inside the solver. You probably never have to call it yourself.
        /// 
        /// Finds the stress and strain values where the maximum and minimum stresses are found to occur.
        /// </summary>
        internal void FindMaxMinStresses(out double _MaxStress, out double _MaxStress_Strain, out double _MinStress, out double _MinStress_Strain)
        {
            // Same scan as the parameterless overload, except that results go to the out
            // parameters and the cached fields are left unchanged. A change to one scan should be
            // mirrored in the other.
            _MaxStress = double.MinValue;
            _MinStress = double.MaxValue;
            _MaxStress_Strain = 0;
            _MinStress_Strain = 0;
            int i = 0;
            foreach (StressStrainSegment s in StressStrainCurve)
            {
                // The first and last segments are skipped here too, so both overloads agree on
                // which segments count.
                if (i <= 0 || i >= StressStrainCurve.Count - 1) { i++; continue; }// The first and last segments might be artificial segements (when using eccentric forces, anyways). Do not take them into consideration.
                // Verify maximum and minimum stresses at the lower and upper bounds of each stress-strain segmen
                if (s.sStart > _MaxStress)
                {
                    _MaxStress = s.sStart;
                    _MaxStress_Strain = s.eStart;
                }
                if (s.sEnd > _MaxStress)
                {
                    _MaxStress = s.sEnd;
                    _MaxStress_Strain = s.eEnd;
                }
                if (s.sStart < _MinStress)
                {
                    _MinStress = s.sStart;
                    _MinStress_Strain = s.eStart;
                }
                if (s.sEnd < _MinStress)
                {
                    _MinStress = s.sEnd;
                    _MinStress_Strain = s.eEnd;
                }
                if (s.Type == StressStrainSegmentType.Quadratic)
                {
                    double a2, a1, a0;
                    Tools.FitToQuadraticCurve(s.eStart, s.sStart, s.eEnd, s.sEnd, s.e3, s.s3, out a2, out a1, out a0);
                    double straintWhereExtremeOccurs = (-a1) / (2 * a2);
                    if ((straintWhereExtremeOccurs >= s.eStart) && (straintWhereExtremeOccurs <= s.eEnd))
                    {
                        double curStress = a2 * straintWhereExtremeOccurs * straintWhereExtremeOccurs + a1 * straintWhereExtremeOccurs + a0;
                        if (curStress > _MaxStress)
                        {
                            _MaxStress = curStress;
                            _MaxStress_Strain = straintWhereExtremeOccurs;
                        }
                        if (curStress < _MinStress)
                        {
                            _MinStress = curStress;
                            _MinStress_Strain = straintWhereExtremeOccurs;
                        }
                    }
                }
                else if (s.Type == StressStrainSegmentType.Cubic)
                {
                    double a3, a2, a1, a0;
                    Tools.FitToCubicCurve(s.eStart, s.sStart, s.eEnd, s.sEnd, s.e3, s.s3, s.e4, s.s4, out a3, out a2, out a1, out a0);

                    // Find the strain s where the minimum or maximum streses occur, solving:
                    // 3*A^3 e^2 + 2*B*e + C = 0
                    double delta = 4 * a2 * a2 - 12 * a3 * a1;//b^{2}-4ac
                    if (delta == 0)
                    {
                        double straintWhereExtremeOccurs = -a2 / (3 * a3);
                        double curStress = a3 * straintWhereExtremeOccurs * straintWhereExtremeOccurs * straintWhereExtremeOccurs + a2 * straintWhereExtremeOccurs * straintWhereExtremeOccurs + a1 * straintWhereExtremeOccurs + a0;
                        if ((straintWhereExtremeOccurs >= s.eStart) && (straintWhereExtremeOccurs <= s.eEnd))
                        {
                            if (curStress > _MaxStress)
                            {
                                _MaxStress = curStress;
                                _MaxStress_Strain = straintWhereExtremeOccurs;
                            }
                            if (curStress < _MinStress)
                            {
                                _MinStress = curStress;
                                _MinStress_Strain = straintWhereExtremeOccurs;
                            }
                        }
                    }
                    else if (delta > 0)
                    {
                        double straintWhereExtremeOccurs = (-2 * a2 + Math.Sqrt(delta)) / (6 * a3);
                        double curStress = a3 * straintWhereExtremeOccurs * straintWhereExtremeOccurs * straintWhereExtremeOccurs + a2 * straintWhereExtremeOccurs * straintWhereExtremeOccurs + a1 * straintWhereExtremeOccurs + a0;
                        if ((straintWhereExtremeOccurs >= s.eStart) && (straintWhereExtremeOccurs <= s.eEnd))
                        {
                            if (curStress > _MaxStress)
                            {
                                _MaxStress = curStress;
                                _MaxStress_Strain = straintWhereExtremeOccurs;
                            }
                            if (curStress < _MinStress)
                            {
                                _MinStress = curStress;
                                _MinStress_Strain = straintWhereExtremeOccurs;
                            }
                        }

                        straintWhereExtremeOccurs = (-2 * a2 - Math.Sqrt(delta)) / (6 * a3);
                        curStress = a3 * straintWhereExtremeOccurs * straintWhereExtremeOccurs * straintWhereExtremeOccurs + a2 * straintWhereExtremeOccurs * straintWhereExtremeOccurs + a1 * straintWhereExtremeOccurs + a0;
                        if ((straintWhereExtremeOccurs >= s.eStart) && (straintWhereExtremeOccurs <= s.eEnd))
                        {
                            if (curStress > _MaxStress)
                            {
                                _MaxStress = curStress;
                                _MaxStress_Strain = straintWhereExtremeOccurs;
                            }
                            if (curStress < _MinStress)
                            {
                                _MinStress = curStress;
                                _MinStress_Strain = straintWhereExtremeOccurs;
                            }
                        }
                    }
                }

                i++;
            }
        }

        /// <summary>
        /// Function internally called by most of the methods in the "Solver" class. You do not need to call it yourself.
        /// 
        /// Returns "true" if the given strain belongs to a "dummy" segmento to avoid singular sectional stiffness.
        /// Returns "false" if the the given strain belongs to a actual "real" segmento, or if the given strain belongs
        /// to no segment at all.
        /// </summary>
        /// <param name="strain"></param>
        /// <returns></returns>
        internal bool BelongsToZeroStressDummySegment(double strain)
        {
            foreach (StressStrainSegment segi in StressStrainCurve)
            {
                // The first segment whose closed interval contains the strain decides the answer.
                // Only dummyZeroStress is reported; dummyHardStiffness segments return false.
                if (strain >= segi.eStart && strain <= segi.eEnd)
                {
                    return segi.dummyZeroStress;
                }
            }
            return false;
        }

        /// <summary>
        /// General purpose function
        /// </summary>
        /// <returns></returns>
        internal double FindPostiveElasticityModulus()
        {
            double E = 0;
            foreach (StressStrainSegment seg in StressStrainCurve)
            {
                // There is no break, so when several segments match, the last one in list order
                // sets E.
                if (seg.eStart <= 0 && seg.eEnd > 0)
                {
                    if (seg.Type == StressStrainSegmentType.Constant)
                    {
                        E = 0;
                    }
                    else if (seg.Type == StressStrainSegmentType.Linear)
                    {
                        double a0, a1;
                        // The out parameters are named so that a1 receives the slope and a0 the
                        // intercept. E is the slope of the segment.
                        Tools.FitToLinearCurve(seg.eStart, seg.sStart, seg.eEnd, seg.sEnd, out a1, out a0);
                        E = a1;
                    }
                    else if (seg.Type == StressStrainSegmentType.Quadratic)
                    {
                        double a0, a1, a2;
                        // With outputs in (e², e, 1) order, a1 is the linear coefficient. That
                        // equals the derivative at e = 0, not a secant slope.
                        Tools.FitToQuadraticCurve(seg.eStart, seg.sStart, seg.eEnd, seg.sEnd, seg.e3, seg.s3, out a2, out a1, out a0);
                        E = a1;
                    }
                    else if (seg.Type == StressStrainSegmentType.Cubic)
                    {
                        double a0, a1, a2, a3;
                        // The same applies to the cubic: a1 is the e¹ coefficient, which is dσ/de
                        // at e = 0.
                        Tools.FitToCubicCurve(seg.eStart, seg.sStart, seg.eEnd, seg.sEnd, seg.e3, seg.s3, seg.e4, seg.s4, out a3, out a2, out a1, out a0);
                        E = a1;
                    }
                }
            }
            // Zero can also be a real result here, for example from a Constant segment. In that
            // case the fallback runs too and may replace it.
            if (E == 0)// Just as a failsafe, in case the positive e is beyond the defined stress-strain curve
            {
                foreach (StressStrainSegment seg in StressStrainCurve)
                {
                    if (seg.eStart < 0 && seg.eEnd >= 0)
                    {
                        // This mirrors the segment through the origin: strain and stress are
                        // negated and the ends swapped, so the mirrored copy runs from −eEnd to
                        // −eStart. Its e¹ coefficient is the slope at e = 0 of the original curve.
                        StressStrainSegment segInv = new StressStrainSegment(0, seg.BelongsToMaterial, -seg.eEnd, -seg.sEnd, -seg.eStart, -seg.sStart, -seg.e3, -seg.s3, -seg.e4, -seg.s4, seg.Type);
                        if (segInv.Type == StressStrainSegmentType.Constant)
                        {
                            E = 0;
                        }
                        else if (segInv.Type == StressStrainSegmentType.Linear)
                        {
                            double a0, a1;
                            Tools.FitToLinearCurve(segInv.eStart, segInv.sStart, segInv.eEnd, segInv.sEnd, out a1, out a0);
                            E = a1;
                        }
                        else if (segInv.Type == StressStrainSegmentType.Quadratic)
                        {
                            double a0, a1, a2;
                            Tools.FitToQuadraticCurve(segInv.eStart, segInv.sStart, segInv.eEnd, segInv.sEnd, segInv.e3, segInv.s3, out a2, out a1, out a0);
                            E = a1;
                        }
                        else if (segInv.Type == StressStrainSegmentType.Cubic)
                        {
                            double a0, a1, a2, a3;
                            Tools.FitToCubicCurve(segInv.eStart, segInv.sStart, segInv.eEnd, segInv.sEnd, segInv.e3, segInv.s3, segInv.e4, segInv.s4, out a3, out a2, out a1, out a0);
                            E = a1;
                        }
                    }
                }
            }
            return E;
        }

        /// <summary>
        /// Overwrites the cached a0..a3 on both segments as a side effect. The 1e-8 absolute
        /// tolerance ignores the size of the coefficients, so this test is strict for large stress
        /// values.
        /// </summary>
        private bool SegmentsHaveSameCoefficients(StressStrainSegment s1, StressStrainSegment s2)
        {
            s1.Get_a_coefficients();
            double s1_a0 = s1.a0;
            double s1_a1 = s1.a1;
            double s1_a2 = s1.a2;
            double s1_a3 = s1.a3;

            s2.Get_a_coefficients();
            double s2_a0 = s2.a0;
            double s2_a1 = s2.a1;
            double s2_a2 = s2.a2;
            double s2_a3 = s2.a3;

            double tolerance = 1e-8;

            if (s1.Type != s2.Type)
            {
                return false;
            }
            else if (Math.Abs(s1_a0 - s2_a0) > tolerance)
            {
                return false;
            }
            else if (Math.Abs(s1_a1 - s2_a1) > tolerance)
            {
                return false;
            }
            else if (Math.Abs(s1_a2 - s2_a2) > tolerance)
            {
                return false;
            }
            else if (Math.Abs(s1_a3 - s2_a3) > tolerance)
            {
                return false;
            }
            else
            {
                return true;
            }
        }
        /// <summary>
        /// Many solvers encounter great performance improvements if the stress-strain curves are segmented very finely. However, for complex curves, such fineness is not needed in many portions of the curves. This method finds adjacent segment that can be combined, reducing the number of total segments.
        /// </summary>
        /// <returns></returns>
        public void ShrinkStressStrainCurve()
        {
            #region Original numbers for each segment
            // Computed but not used by the merge below.
            int[] originalIndex = new int[this.StressStrainCurve.Count];
            originalIndex[0] = 0;
            for (int i = 1; i < this.StressStrainCurve.Count; i++)
            {
                StressStrainSegment seg_i_minus_1 = this.StressStrainCurve[i - 1];
                StressStrainSegment seg_i = this.StressStrainCurve[i];
                if (SegmentsHaveSameCoefficients(seg_i_minus_1, seg_i))
                {
                    originalIndex[i] = originalIndex[i - 1];
                }
                else
                {
                    originalIndex[i] = originalIndex[i - 1] + 1;
                }
            }
            #endregion

            #region Combine segments
            List<StressStrainSegment> newStressStrain = new List<StressStrainSegment>();

            int i_ini = 1;
            int j = 0;
            double eStart = 0;
            double sStart = 0;
            double eEnd = 0;
            double sEnd = 0;
            // i_ini is 1-based. Each outer pass takes segment i_ini-1 and absorbs every following
            // segment with matching coefficients. Only the first segment's interior points, type
            // and dummy flags carry over to the merged segment.
            while (i_ini <= this.StressStrainCurve.Count)
            {
                // Throws on an empty StressStrainCurve only where the list is indexed. With zero
                // segments the while loop is skipped and the curve stays empty.
                var segAux = this.StressStrainCurve[i_ini - 1];
                eStart = segAux.eStart;
                sStart = segAux.sStart;
                eEnd = segAux.eEnd;
                sEnd = segAux.sEnd;

                // Every later segment is compared with the run's first segment, not with its
                // immediate neighbour, so a run stops as soon as anything differs from that first
                // segment.
                for (int k = i_ini + 1; k <= this.StressStrainCurve.Count; k++)
                {
                    if (SegmentsHaveSameCoefficients(this.StressStrainCurve[k - 1], this.StressStrainCurve[i_ini - 1]))
                    {
                        // Advancing i_ini inside the loop makes the outer loop resume after the
                        // last absorbed segment.
                        i_ini++;
                        eEnd = this.StressStrainCurve[k - 1].eEnd;
                        sEnd = this.StressStrainCurve[k - 1].sEnd;
                    }
                    else
                    {
                        break;
                    }
                }

                i_ini++;
                // Indexes are renumbered from 0 in order. Equals depends on index, so segments
                // from before the merge no longer compare equal to the merged ones.
                StressStrainSegment newSeg = new StressStrainSegment(j,
                                                                                    segAux.BelongsToMaterial,
                                                                                    eStart,
                                                                                    sStart,
                                                                                    eEnd,
                                                                                    sEnd,
                                                                                    segAux.e3,
                                                                                    segAux.s3,
                                                                                    segAux.e4,
                                                                                    segAux.s4,
                                                                                    segAux.Type);
                newSeg.dummyZeroStress = segAux.dummyZeroStress;
                newSeg.dummyHardStiffness = segAux.dummyHardStiffness;

                j++;
                newStressStrain.Add(newSeg);
            }

            // Write the new stress-strain segments
            this.StressStrainCurve.Clear();
            // The curve is filled back from clones, so newStressStrain is not shared with the
            // material.
            foreach (var seg in newStressStrain)
            {
                this.StressStrainCurve.Add(seg.Clone());
            }
            #endregion
        }

        /// <summary>
        /// Returns sEnd of the first segment that straddles zero from the tension side. Returns 0
        /// if there is no such segment. Concrete, which carries (almost) no tension, yields at the
        /// peak stress of its compression side.
        /// </summary>
        internal double FindYieldStress()
        {
            if (Type == MaterialType.Concrete) return -StressStrainCurve.Min(s => Math.Min(s.sStart, s.sEnd));
            foreach (StressStrainSegment seg in this.StressStrainCurve)
            {
                if (seg.eStart <= 0 && seg.eEnd > 0)
                {
                    return seg.sEnd;
                }
            }
            return 0;
        }

        /// <summary>
        /// Deep copy: every segment is cloned, so editing the copy's curve leaves this material
        /// unchanged.
        /// </summary>
        public Material Clone()
        {
            Material ans = new Material();
            ans.name = this.name;
            ans.Type = this.Type;
            ans.MaxStress = this.MaxStress;
            ans.MinStress = this.MinStress;
            ans.MaxStress_Strain = this.MaxStress_Strain;
            ans.MinStress_Strain = this.MinStress_Strain;
            ans.AllowStrainsOutsideCurve = this.AllowStrainsOutsideCurve;
            ans.eyd_Reinforcement = this.eyd_Reinforcement;
            ans.confined = this.confined;
            ans.fc = this.fc;
            ans.fyd = this.fyd;

            foreach (StressStrainSegment s in this.StressStrainCurve)
            {
                ans.StressStrainCurve.Add(s.Clone());
            }

            return ans;
        }
        #endregion

    }
}
