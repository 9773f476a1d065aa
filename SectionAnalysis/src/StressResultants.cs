using System.Collections.Generic;
using Geometry;

namespace SectionAnalysis
{
    /// <summary>
    /// Sums the stress resultants of a section one polygon at a time. The stress over a polygon is
    /// a cubic in y, b0 + b1*y + b2*y^2 + b3*y^3, so each resultant is those coefficients times the
    /// cached area moments of the polygon.
    /// </summary>
    public class StressResultants
    {
        /// <summary>
        /// Gradient of the normal strain field along y.
        /// </summary>
        public double phi;

       /// <summary>
        /// Axial strain of normal stress field at (0,0)
        /// </summary>
        public double e0;

        /// <summary>
        /// Coefficients of the stress polynomial in y for the polygon last passed to Get_b_values.
        /// They are shared state, so call Get_b_values for a polygon before Nx_j, My_j or Mz_j for
        /// it.
        /// </summary>
        public double b0, b1, b2, b3;

        /// <summary>
        /// Materials, addressed by the material index of the polygons
        /// </summary>
        public List<Material> Materials = new List<Material>();

        #region Methods
        /// <summary>
        /// Turns the strain plane (e0, phi) into the stress polynomial of the curve segment
        /// assigned to the polygon.
        /// </summary>
        public void Get_b_values(CurviLinearPolygon CLPol)
        {
            // Concentrated bars are evaluated from their centre strain in the *_j methods and need
            // no polynomial.
            if (CLPol.IsReinforcementAndHandleAsConcLoad)
                return;

            Material mat = Materials[CLPol.MaterialIndex];

            // When the index is -1, the strain lies outside every curve segment and b0..b3 are set
            // to zero.
            if (CLPol.MaterialSegmentIndex > -1)
            {
                mat.StressStrainCurve[CLPol.MaterialSegmentIndex].Get_b_coefficients(e0, phi, out b0, out b1, out b2, out b3);
            }
            else
            {
                b0 = 0; b1 = 0; b2 = 0; b3 = 0;
            }
        }

        /// <summary>
        /// Fills the polygon cache with the area moments of y^n (row 0) and x*y^n (row 1). Geometry
        /// alone decides these values, so they are computed at most once for the axial set and once
        /// for the full set.
        /// </summary>
        public void Integrations(CurviLinearPolygon CLPol, bool OnlyAxialForce)
        {
            if (CLPol.IsReinforcementAndHandleAsConcLoad)
                return;

            if (CLPol.IntegrCalculatedForAll) // nothing to do
                return;

            // A cache that covers only the axial moments is enough when only the axial force is
            // wanted.
            if (OnlyAxialForce && CLPol.IntegrCalculatedForAxial)
                return;

            // Integrator.I reads the old CLPol.Integrations to restore the axial terms already
            // cached, so the old array must still be in place when it runs.
            double[,] I = Integrator.I(CLPol, OnlyAxialForce);
            CLPol.Integrations = new double[2, 5]; // all new
            CLPol.Integrations[0, 0] = I[0, 0];
            CLPol.Integrations[0, 1] = I[0, 1];
            CLPol.Integrations[0, 2] = I[0, 2];
            CLPol.Integrations[0, 3] = I[0, 3];
            CLPol.Integrations[0, 4] = I[0, 4];

            CLPol.Integrations[1, 0] = I[1, 0];
            CLPol.Integrations[1, 1] = I[1, 1];
            CLPol.Integrations[1, 2] = I[1, 2];
            CLPol.Integrations[1, 3] = I[1, 3];
        }

        /// <summary>
        /// Axial force of one polygon: the integral of the stress over its area.
        /// </summary>
        public double Nx_j(CurviLinearPolygon CLPol)
        {
            if (CLPol.IsReinforcementAndHandleAsConcLoad)
            {
                // A bar is taken as a disc with uniform stress equal to the stress at the strain
                // of its centre. For example, radius 10 and stress 500 give 500 * pi * 100, about
                // 157080.
                double e = e0 + phi * CLPol.RightArcCenter.y;
                return Materials[CLPol.MaterialIndex].FindStressAtStrain(e) * System.Math.PI * CLPol.RightSegment.Radius * CLPol.RightSegment.Radius;
            }
            else
                return  b0 * CLPol.Integrations[0, 0] + b1 * CLPol.Integrations[0, 1] + b2 * CLPol.Integrations[0, 2] + b3 * CLPol.Integrations[0, 3];
        }

        /// <summary>
        /// Moment of the axial stress about y: each stress term is weighted by one more power of y,
        /// so the integrals shift up by one column.
        /// </summary>
        public double My_j(CurviLinearPolygon CLPol)
        {
            if (CLPol.IsReinforcementAndHandleAsConcLoad)
            {
                double e = e0 + phi * CLPol.RightArcCenter.y;
                return Materials[CLPol.MaterialIndex].FindStressAtStrain(e) * System.Math.PI * CLPol.RightSegment.Radius * CLPol.RightSegment.Radius * CLPol.RightArcCenter.y;
            }
                else
                return (b0 * CLPol.Integrations[0, 1] + b1 * CLPol.Integrations[0, 2] + b2 * CLPol.Integrations[0, 3] + b3 * CLPol.Integrations[0, 4]);
        }

        /// <summary>
        /// Moment about z, taken from the x-weighted integrals in row 1; callers negate it, so
        /// positive x lies on the side of negative moment.
        /// </summary>
        public double Mz_j(CurviLinearPolygon CLPol)
        {
            if (CLPol.IsReinforcementAndHandleAsConcLoad)
            {
               double e = e0 + phi * CLPol.RightArcCenter.y;
                return Materials[CLPol.MaterialIndex].FindStressAtStrain(e) * System.Math.PI * CLPol.RightSegment.Radius * CLPol.RightSegment.Radius * CLPol.RightArcCenter.x;
            }
            else
                return b0 * CLPol.Integrations[1, 0] + b1 * CLPol.Integrations[1, 1] + b2 * CLPol.Integrations[1, 2] + b3 * CLPol.Integrations[1, 3];
        }
        #endregion

    }

}
