/*
 * One piece of a material's stress-strain curve: a strain interval from eStart to eEnd, with its
 * end stresses and, for quadratic and cubic types, one or two interior points that fix the
 * polynomial. Get_a_coefficients fits s = a0 + a1·e + a2·e² + a3·e³ into cached fields.
 * Get_b_coefficients reads those fields, so it must run after them. Equals and Clone identify a
 * segment by its material name and index.
 */
using Geometry;
using System;

namespace SectionAnalysis
{
    [Serializable]
    public class StressStrainSegment
    {
        #region Fields
        public double eStart;
        public double sStart;
        public double eEnd;
        public double sEnd;
        public double e3;//This is a point betweeen eStart and eEnd
        public double s3;
        public double e4; // This is a point betweeen eStart and eEnd, used for cubic segments
        public double s4;
        public StressStrainSegmentType Type;
        public string BelongsToMaterial;
        /// <summary>
        /// Together with BelongsToMaterial, this is the only data Equals compares.
        /// </summary>
        public int index;

        /// <summary>
        /// Flag to identify a reinforcement segment created by the software, to allow for a stress-free strain region when reinforcements are in compression
        /// </summary>
        public bool dummyZeroStress = false;

        /// <summary>
        /// Flag to identify a concrete segment created by the software, to allow for a high stiffness region between concrete crushing and reinforcements fracture
        /// </summary>
        public bool dummyHardStiffness = false;

        // For speed later, if needed. Not updated internally
        internal double a0 = 0;
        /// <summary>
        /// Zero until Get_a_coefficients runs; after that they hold the fitted polynomial, with a3
        /// as the cubic term.
        /// </summary>
        internal double a1 = 0;
        internal double a2 = 0;
        internal double a3 = 0;
        #endregion

        #region Constructor

        public StressStrainSegment(  int _index, string _BelongsToMaterial, double _eStart,
                                                double _sStart,double _eEnd,double _sEnd,
                                                double _e3,double _s3, double _e4, double _s4,
                                                StressStrainSegmentType _Type)
        {
            this.index = _index;
            this.BelongsToMaterial = _BelongsToMaterial;

            this.eStart = _eStart;
            this.eEnd = _eEnd;
            this.sStart = _sStart;
            this.sEnd = _sEnd;
            this.e3 = _e3;
            this.s3 = _s3;
            this.e4 = _e4;
            this.s4 = _s4;
            this.Type = _Type;
        }
        #endregion

        #region Methods
        public void Get_a_coefficients()
        {
            // Resetting first means lower-order types leave the unused higher coefficients at
            // zero; for example, a segment switched from Cubic to Linear drops its old a3.
            this.a0 = 0;
            this.a1 = 0;
            this.a2 = 0;
            this.a3 = 0;
            switch (this.Type)
            {
                case StressStrainSegmentType.Cubic:
                    Geometry.Tools.FitToCubicCurve(this.eStart, this.sStart, this.eEnd, this.sEnd, this.e3, this.s3, this.e4, this.s4, out this.a3, out this.a2, out this.a1, out this.a0);
                    break;
                case StressStrainSegmentType.Quadratic:
                    Geometry.Tools.FitToQuadraticCurve(this.eStart, this.sStart, this.eEnd, this.sEnd, this.e3, this.s3, out this.a2, out this.a1, out this.a0);
                    break;
                case StressStrainSegmentType.Linear:
                    Geometry.Tools.FitToLinearCurve(this.eStart, this.sStart, this.eEnd, this.sEnd, out this.a1, out this.a0);
                    break;
                case StressStrainSegmentType.Constant:
                    // Only sStart is used here, so a different sEnd on a Constant segment has no
                    // effect on the coefficients.
                    this.a0 = this.sStart;
                    break;
            }
        }
        /// <summary>
        /// Substitutes e = e0 + phi·t into the cached cubic and expands in t, giving b0 + b1·t +
        /// b2·t² + b3·t³. For example, a linear segment with a1 = 200 and a0 = 0, with e0 = 0.001
        /// and phi = 0.002, gives b0 = 0.2, b1 = 0.4 and b2 = b3 = 0.
        /// </summary>
        public void Get_b_coefficients(double e0, double phi, out double b0, out double b1, out double b2, out double b3)
        {
            b0 = this.a0 + this.a1 * e0 + this.a2 * e0 * e0 + this.a3 * e0 * e0 * e0;
            b1 = 3 * this.a3 * e0 * e0 * phi + 2 * this.a2 * e0 * phi + this.a1 * phi;
            b2 = 3 * this.a3 * e0 * phi * phi + this.a2 * phi * phi;
            b3 = this.a3 * phi * phi * phi;
        }

        public override bool Equals(object obj)
        {
            // The exact type test makes derived-type instances unequal. Strains and stresses are
            // not compared, so two segments with the same material and index are equal even if
            // their shapes differ.
            if (obj != null && obj.GetType() == typeof(StressStrainSegment))
            {
                StressStrainSegment s = (StressStrainSegment)obj;
                if (s.BelongsToMaterial == this.BelongsToMaterial && s.index == this.index)
                {
                    return true;
                }
            }
            return false;
        }

        public StressStrainSegment Clone()
        {
            // The cached coefficients and both dummy flags are copied too, so a clone can be used
            // without refitting.
            StressStrainSegment cloneObj = new StressStrainSegment(
                this.index,
                this.BelongsToMaterial,
                this.eStart,
                this.sStart,
                this.eEnd,
                this.sEnd,
                this.e3,
                this.s3,
                this.e4,
                this.s4,
                this.Type)
            {
                a0 = this.a0,
                a1 = this.a1,
                a2 = this.a2,
                a3 = this.a3,
                dummyZeroStress = this.dummyZeroStress,
                dummyHardStiffness = this.dummyHardStiffness
            };
            return cloneObj;
        }
        #endregion
    }
}
