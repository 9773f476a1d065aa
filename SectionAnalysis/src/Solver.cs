using GiftWrapping;
using Geometry;
using Parameters;
using Results;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Threading.Tasks;

namespace SectionAnalysis
{
    /// <summary>
    /// Holds one model plus the working state of the analysis in progress. Several methods
    /// overwrite instance fields (CLPolygons, clPcr, min_strain, max_strain, zUp and the other
    /// bounds, the _ToFind_ values), so results depend on the order of calls. Parallel loops in
    /// this class either give each strip its own cloned materials or each angle its own strip list,
    /// and they prepare those lists serially beforehand.
    /// </summary>
    public class Solver
    {

        /// <summary>
        /// Starts as an empty model. The helper solvers made in DeformedConfiguration,
        /// StrainPlaneConfiguration and CalculateForcesForPolygons fill its lists member by member
        /// rather than replacing it, so for them the property setter, and with it the padding, runs
        /// only where setAnalysisModel is called explicitly.
        /// </summary>
        public AnalysisModel _analysisModel = new AnalysisModel();
        /// <summary>
        /// The getter hands out the live model, not a copy, so a caller that changes Polygons or
        /// Materials through it changes what every later analysis on this solver sees.
        /// </summary>
        public AnalysisModel analysisModel
        {
            get
            {
                return _analysisModel;
            }
            set
            {
                _analysisModel = value;
                setAnalysisModel();
            }
        }
        /// <summary>
        /// Indices of the materials that at least one polygon references through
        /// MaterialIndexProperty, built by InsertDummyMaterialSegments. Later loops over Materials
        /// use it to skip unused materials, so it stays null until setAnalysisModel has run, and
        /// PreproccessingOfCrossSection needs it filled.
        /// </summary>
        List<int> materialIndecesAssignedToProperties;
        /// <summary>
        /// Strip list of the most recent preprocessing made by DeformedConfiguration,
        /// StrainPlaneConfiguration or s(); s() replaces it on every call.
        /// </summary>
        List<CurviLinearPolygon> CLPolygons = new List<CurviLinearPolygon>();
        /// <summary>
        /// Creator from the latest preprocessing. BreakAtSpecifiedYLocations reads its minx and
        /// maxx to span the horizontal cut line, so its extent has to cover the strips being cut.
        /// </summary>
        CLPolygonsCreator clPcr;

        /// <summary>
        /// Slope of the steep end segments added to every used material curve.
        /// </summary>
        const double DummyEy = 2.1e+08;

        /// <summary>
        /// Any assignment through the analysisModel property calls this. It shrinks each curve and
        /// then pads it. Assigning directly to _analysisModel skips both steps.
        /// </summary>
        public void setAnalysisModel()
        {
            // Every material is shrunk, used or not, while the padding below only touches
            // materials that some polygon references.
            foreach (Material mat in _analysisModel.Materials)
            {
                mat.ShrinkStressStrainCurve();
            }
            // Padding has to finish before anything else reads a curve, because it inserts
            // segments at position 0 and renumbers every segment index.
            InsertDummyMaterialSegments();
            // Reads only polygon geometry and material indices, so its position after the padding
            // does not affect its result.
            FillBackGroundMaterialsOfPolygons();
        }

        /// <summary>
        /// For each non-point polygon, collects every other polygon that contains it. The
        /// containers are ordered so the last entry is the innermost one, and that polygon's
        /// material becomes this polygon's background material. Polygons with no container keep
        /// their existing value.
        /// </summary>
        private void FillBackGroundMaterialsOfPolygons()
        {
            List<Polygon> polygonsAssignedAsBackGroundMaterial = new List<Polygon>();

            Polygon p1, p2;
            bool isInside;
            int i1, i2;
            // Both loops are 1-based and index with i - 1. Every ordered pair of polygons is
            // tested, so the work grows with the square of the polygon count.
            for (i1 = 1; i1 <= analysisModel.Polygons.Count; i1++)
            {
                // Bars handled as point loads get no container search and keep whatever background
                // index they already had.
                if (analysisModel.Polygons[i1 - 1].IsReinforcement && analysisModel.CalculationParams.HandleReinforcementsAsPoints)
                {
                    continue;
                }

                List<Polygon> polBackgrounds = new List<Polygon>();
                for (i2 = 1; i2 <= analysisModel.Polygons.Count; i2++)
                {
                    p1 = analysisModel.Polygons[i1 - 1];
                    p2 = analysisModel.Polygons[i2 - 1];
                    isInside = false;

                    // A polygon is not compared with itself; only other polygons can become its
                    // container.
                    if (!(p1.Equals(p2)))
                    {
                        if (p1.PolygonInsidePolygon(p2))
                        {
                            isInside = true;
                        }
                    }
                    if (isInside)
                    {
                        // Containers are collected in polygon order; the sort below reorders them
                        // by nesting.
                        polBackgrounds.Add(p2);
                    }
                }
                if (polBackgrounds.Count > 0)
                {
                    int i, j;
                    Polygon pp;

                    // Bubble sort over Count+1 passes. Whenever [j-1] lies inside [j], the two are
                    // swapped, so containers move toward the front and the innermost ends up last.
                    for (i = polBackgrounds.Count - 1; i >= -1; i += -1)
                    {
                        for (j = polBackgrounds.Count - 1; j >= 1; j += -1)
                        {
                            if (polBackgrounds[j - 1].PolygonInsidePolygon(polBackgrounds[j]))
                            {
                                // The swap stores clones, so polBackgrounds ends up holding
                                // copies. Only the MaterialIndexProperty of its last entry is read
                                // afterwards.
                                pp = polBackgrounds[j - 1].Clone();
                                polBackgrounds[j - 1] = polBackgrounds[j].Clone();
                                polBackgrounds[j] = pp.Clone();
                            }
                        }
                    }

                    // Only the background material index changes on the live polygon; nothing else
                    // is taken from the container.
                    analysisModel.Polygons[i1 - 1].BackgroundMaterialIndexProperty = polBackgrounds[polBackgrounds.Count - 1].MaterialIndexProperty;
                }

            }
        }

        /// <summary>
        /// Pads the stress-strain curve of every material used by a polygon in two stages. First,
        /// zero-stress segments stretch each curve to the common strain range of all used
        /// materials, so one strain plane can be evaluated on every material. Second, one steep
        /// segment is added at each end, reaching out to -10 and +10. Those end segments are marked
        /// dummyHardStiffness and everything downstream relies on them being the first and last
        /// segments.
        /// </summary>
        private void InsertDummyMaterialSegments()
        {
            //This function, inserts two dummy segments in the material stress strain curvers with Ey. modulus equal to  "DummyEy" and zero stress.
            //It ensures for areas outside of curve, the stress be zero.

            materialIndecesAssignedToProperties = new List<int>();
            // Indices are gathered in the order polygons first use them; Contains drops
            // duplicates, so a material shared by several polygons is listed once.
            foreach (Polygon pol in analysisModel.Polygons)
            {
                int MatIndexProperty = pol.MaterialIndexProperty;
                if (!materialIndecesAssignedToProperties.Contains(MatIndexProperty))
                {
                    materialIndecesAssignedToProperties.Add(MatIndexProperty);
                }
            }

            // Only materials referenced by some polygon's MaterialIndexProperty take part. The
            // position in Materials is matched against that list, so the two orders must
            // correspond.
            int i = 0;
            // These start at the opposite extremes so the first used material sets both. With no
            // referenced material they stay at MaxValue and MinValue, and the padding loops below
            // change nothing because every Contains test fails.
            double minStrain = double.MaxValue;
            double maxStrain = double.MinValue;
            foreach (Material mat1 in analysisModel.Materials)
            {
                if (materialIndecesAssignedToProperties.Contains(i))
                {
                    // This relies on each used curve being ordered by strain, with the lowest
                    // strain in its first segment and the highest in its last.
                    minStrain = Math.Min(minStrain, mat1.StressStrainCurve[0].eStart);
                    maxStrain = Math.Max(maxStrain, mat1.StressStrainCurve[mat1.StressStrainCurve.Count - 1].eEnd);
                }
                i++;
            }

            i = 0;
            foreach (Material mat in analysisModel.Materials)
            {
                if (materialIndecesAssignedToProperties.Contains(i))
                {
                    double sstart = mat.StressStrainCurve[0].eStart;
                    // Example: a concrete curve from -0.0035 to 0 next to a steel curve from -0.01
                    // to 0.01 gives concrete a zero-stress segment from -0.01 to -0.0035 here, and
                    // another from 0 to 0.01 below.
                    if (sstart > minStrain)
                    {
                        // The index passed here is provisional; every segment is renumbered once
                        // the steep end segments are in place.
                        StressStrainSegment sss = new StressStrainSegment(0, mat.name, minStrain, 0, sstart, 0, 0, 0, 0, 0, StressStrainSegmentType.Linear);
                        // The flag lets later code tell padding from real behaviour:
                        // GetTensile_esu_fromAllReinf, findForces and the material's zero-stress
                        // test stop at or skip these segments.
                        sss.dummyZeroStress = true;
                        mat.StressStrainCurve.Insert(0, sss);
                    }

                    double sEnd = mat.StressStrainCurve[mat.StressStrainCurve.Count - 1].eEnd;
                    if (sEnd < maxStrain)
                    {
                        // Built with index Count before the Add, so it already holds the next
                        // position, though the renumbering below overwrites it anyway.
                        StressStrainSegment sss = new StressStrainSegment(mat.StressStrainCurve.Count, mat.name, sEnd, 0, maxStrain, 0, 0, 0, 0, 0, StressStrainSegmentType.Linear);
                        sss.dummyZeroStress = true;
                        mat.StressStrainCurve.Add(sss);
                    }
                }
                i++;
            }

            // The steep end segments reach out to strains of -10 and +10.
            double maxdiff = 10; // means that after 10 strains, linear behavior is considered
            i = 0;
            foreach (Material mat in analysisModel.Materials)
            {
                if (materialIndecesAssignedToProperties.Contains(i))
                {
                    // The slope is DummyEy, starting from the first real point. If that point is
                    // (-0.0035, -30000), the segment runs from strain -10 at stress -30000 + (-10
                    // + 0.0035) * 2.1e8 up to strain -0.0035 at stress -30000.
                    StressStrainSegment sss1 = new StressStrainSegment(
                    0, mat.name,
                    -maxdiff, mat.StressStrainCurve[0].sStart + (-maxdiff - mat.StressStrainCurve[0].eStart) * DummyEy,
                    mat.StressStrainCurve[0].eStart, mat.StressStrainCurve[0].sStart,
                    0, 0, 0, 0, StressStrainSegmentType.Linear);
                    sss1.dummyHardStiffness = true;
                    mat.StressStrainCurve.Insert(0, sss1);
                    // Mirror of the bottom segment with the same slope DummyEy. Example: a last
                    // real point at (0.01, 500000) gives stress 500000 + 9.99 * 2.1e8 at strain
                    // +10, so stress keeps rising past the curve's end.
                    StressStrainSegment sss2 = new StressStrainSegment(
                    mat.StressStrainCurve.Count,
                    mat.name, mat.StressStrainCurve[mat.StressStrainCurve.Count - 1].eEnd, mat.StressStrainCurve[mat.StressStrainCurve.Count - 1].sEnd,
                    maxdiff, mat.StressStrainCurve[mat.StressStrainCurve.Count - 1].sEnd + (maxdiff - mat.StressStrainCurve[mat.StressStrainCurve.Count - 1].eEnd) * DummyEy,
                    0, 0, 0, 0, StressStrainSegmentType.Linear);
                    // Together with sss1 this fixes the layout that later code indexes by
                    // position: index 0 and Count-1 are steep, 1 and Count-2 are the outermost
                    // non-steep segments.
                    sss2.dummyHardStiffness = true;
                    mat.StressStrainCurve.Add(sss2);

                    // Inserting at position 0 shifts every segment, so indices are renumbered.
                    // BreakAtSpecifiedYLocations stores sss.index as MaterialSegmentIndex and
                    // later reads the curve by that position.
                    int j = 0;
                    // After renumbering, each segment's index equals its list position, which is
                    // what the MaterialSegmentIndex lookups in findForces rely on.
                    foreach (StressStrainSegment sss in mat.StressStrainCurve)
                    {
                        sss.index = j;
                        j++;
                    }
                }
                i++;
            }

            //Now that the stress strain curve arengthened by dummy segments on both sides, stresses corresponding to max and min strain (not moved strain) are found
            i = 0;
            foreach (Material mat in analysisModel.Materials)
            {
                if (materialIndecesAssignedToProperties.Contains(i))
                {
                    // FindMaxMinStresses must run before Get_a_coefficients, as the existing note
                    // states. Both run only after all padding is in place, so they see the final
                    // curve.
                    mat.FindMaxMinStresses();
                    // Coefficients are computed for the padding and steep segments too, so every
                    // segment a strip can be assigned to has them.
                    foreach (StressStrainSegment seg in mat.StressStrainCurve)
                    {
                        seg.Get_a_coefficients();// Note: should be done after FindMaxMinStresses.
                    }
                }
                i++;
            }
        }

        internal List<CurviLinearPolygon> PreproccessingOfCrossSection(bool parallel, double theta, out double _min_strain, out double _max_strain)
        {
            // A new creator each call, so clPcr always matches the strips returned here. Its
            // Polygons is the live polygon list itself, not a copy.
            clPcr = new CLPolygonsCreator();
            clPcr.Polygons = analysisModel.Polygons;

            // Strips are built for angle theta. Later strain evaluations use only the strips' y
            // coordinates, so this angle alone sets the direction in which curvature acts.
            clPcr.Create(theta, analysisModel.CalculationParams.HandleReinforcementsAsPoints, parallel);
            // Out values start inverted so the first admitted segment sets them; if no material is
            // used they stay at MaxValue and MinValue.
            _min_strain = double.MaxValue;
            _max_strain = double.MinValue;

            int i = 0;
            foreach (Material mat in analysisModel.Materials)
            {
                // Requires the used-material list from setAnalysisModel; the strain range depends
                // only on the material curves, not on theta.
                if (materialIndecesAssignedToProperties.Contains(i))
                {
                    int j = 0;
                    foreach (StressStrainSegment sss in mat.StressStrainCurve)
                    {
                        // Skips the first and last segments, which are the steep ones reaching to
                        // +/-10. The allowed strain range therefore covers the real curve plus the
                        // zero-stress padding, and Find_e0 brackets its root from this range.
                        if (j > 0 & j < (mat.StressStrainCurve.Count - 1))
                        {
                            // Both ends of every inner segment take part. Example: with padding,
                            // concrete and steel both span -0.01 to 0.01, so the range becomes
                            // [-0.01, 0.01].
                            _min_strain = Math.Min(sss.eEnd, Math.Min(sss.eStart, _min_strain));
                            _max_strain = Math.Max(sss.eEnd, Math.Max(sss.eStart, _max_strain));
                        }
                        j++;
                    }
                }
                i++;
            }

            // Stores the section bounds in the zUp, zDown, yRight and yLeft fields.
            // CheckForConventionalFailure, CalculateInertiaData and PlasticModuliAndPlasticCenter
            // read whichever preprocessing ran last.
            Find_z_y_Limits(clPcr.CLPolygons, out zUp, out zDown, out yRight, out yLeft);

            // Returns the creator's own list. Later FindYLocationsToBreak calls write YtoBreak on
            // these strip objects, which is why some callers clone them first.
            return clPcr.CLPolygons;
        }

        /// <summary>
        /// Extremes of the last preprocessed section in its rotated frame: zUp and zDown bound y,
        /// yRight and yLeft bound x. Every PreproccessingOfCrossSection call overwrites them.
        /// </summary>
        public double zUp = double.MinValue, zDown = double.MaxValue, yRight = double.MinValue, yLeft = double.MaxValue;

        /// <summary>
        /// Bounding box of the strips, widened by the tangent points of curved sides; FindTangent
        /// is called with angle 0.
        /// </summary>
        void Find_z_y_Limits(List<CurviLinearPolygon> CLPols, out double _zUp, out double _zDown, out double _yRight, out double _yLeft)
        {
            _zUp = double.MinValue;
            _zDown = double.MaxValue;
            _yRight = double.MinValue;
            _yLeft = double.MaxValue;

            // Straight-side bounds come from Point1 and Point3 of each strip, the two corners
            // opposite each other.
            foreach (CurviLinearPolygon clp in CLPols)
            {
                _zUp = Math.Max(_zUp, clp.Point1.y);
                _zUp = Math.Max(_zUp, clp.Point3.y);
                _yRight = Math.Max(_yRight, clp.Point1.x);
                _yRight = Math.Max(_yRight, clp.Point3.x);

                _zDown = Math.Min(_zDown, clp.Point1.y);
                _zDown = Math.Min(_zDown, clp.Point3.y);
                _yLeft = Math.Min(_yLeft, clp.Point1.x);
                _yLeft = Math.Min(_yLeft, clp.Point3.x);

                if (clp.RightSideCurved)
                {
                    double alpha1, alpha2;
                    Point _p1 = null;
                    Point _p2 = null;
                    if (Tools.FindTangent(true, 0, clp.RightSegment, out _p1, out alpha1, out _p2, out alpha2))
                    {
                        // When FindTangent gives two points, only the first non-null one widens
                        // the range.
                        if (_p1 != null)
                        {
                            _yRight = Math.Max(_yRight, _p1.x);
                            _yLeft = Math.Min(_yLeft, _p1.x);
                        }
                        else if (_p2 != null)
                        {
                            _yRight = Math.Max(_yRight, _p2.x);
                            _yLeft = Math.Min(_yLeft, _p2.x);
                        }
                    }
                }
                if (clp.LeftSideCurved)
                {
                    double alpha1, alpha2;
                    Point _p1 = null;
                    Point _p2 = null;
                    if (Tools.FindTangent(true, 0, clp.LeftSegment, out _p1, out alpha1, out _p2, out alpha2))
                    {
                        if (_p1 != null)
                        {
                            _yRight = Math.Max(_yRight, _p1.x);
                            _yLeft = Math.Min(_yLeft, _p1.x);
                        }
                        else if (_p2 != null)
                        {
                            _yRight = Math.Max(_yRight, _p2.x);
                            _yLeft = Math.Min(_yLeft, _p2.x);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Clears and refills YtoBreak on every strip except concentrated-load reinforcement.
        /// </summary>
        public void FindYLocationsToBreak(List<CurviLinearPolygon> _clPolygons, double e0, double phi, bool ForceToBreakAtZeroStrain)
        {
            //Find locations "y" in y-z coordinates, where it's needed to break curvi-linear polygons, based on "Disscretization of Cross Section"
            foreach (CurviLinearPolygon clp in _clPolygons)
            {
                // Point bars are never cut. BreakAtSpecifiedYLocations skips them as well, so
                // their YtoBreak is not read there.
                if (clp.IsReinforcementAndHandleAsConcLoad) continue;

                // A fresh list each call, so cuts from an earlier strain plane never carry over.
                clp.YtoBreak = new List<double>();
                Material mat = analysisModel.Materials[clp.MaterialIndex];
                // Point1 and Point2 form the bottom edge of a strip, Point3 and Point4 its top
                // edge, as the piece building in BreakAtSpecifiedYLocations shows. These are the
                // bottom and top strains.
                double strain1 = e0 + phi * clp.Point1.y;
                double strain2 = e0 + phi * clp.Point3.y;
                // Ordered by value because a negative phi makes the bottom strain the larger one.
                double lowStrain = Math.Min(strain1, strain2);
                double highStrain = Math.Max(strain1, strain2);

                foreach (StressStrainSegment sss in mat.StressStrainCurve)
                {
                    // Strain is linear in y: e = e0 + phi*y. Every segment start that falls
                    // strictly between the two end strains becomes a y at which the strip is cut,
                    // so each piece lies on a single segment of the curve.
                    if (sss.eStart > lowStrain & sss.eStart < highStrain)
                    {
                        //if yes, intersect the segment of section with e-phi with a line with eStart = strainValue
                        double newe_k = sss.eStart;

                        // Slope and intercept of the strain line along the strip. Example: strain1
                        // = -0.002 at y = 0.1 and strain2 = 0.001 at y = 0.4 give slope 0.01 and
                        // intercept -0.003; a segment start of 0 then gives y_i = 0.3.
                        double newsd = (strain2 - strain1) / (clp.Point3.y - clp.Point2.y);
                        double newe_ks0 = strain1 - newsd * clp.Point2.y;
                        double y_i = (newe_k - newe_ks0) / newsd;

                        // The cut must fall strictly inside the strip's height, which is a second
                        // guard against zero-height pieces.
                        if (y_i > clp.Point2.y & y_i < clp.Point3.y)
                        {
                            clp.YtoBreak.Add(y_i);
                        }
                    }
                }

                // Used where tension and compression resultants are split, so no piece has strains
                // of both signs. The strain2 != strain1 test rules out a zero slope when phi is
                // zero.
                if (ForceToBreakAtZeroStrain)
                {
                    if (strain2 != strain1)
                    {
                        double newsd = (strain2 - strain1) / (clp.Point3.y - clp.Point2.y);
                        double newe_ks0 = strain1 - newsd * clp.Point2.y;
                        double y_zeroStrain = (0 - newe_ks0) / newsd;
                        if (y_zeroStrain > clp.Point2.y & y_zeroStrain < clp.Point3.y)
                        {
                            clp.YtoBreak.Add(y_zeroStrain);
                        }
                    }
                }

                // Cut positions closer than GeometricParameters.ZeroDist collapse into one, so no
                // sliver strips are produced. They are then sorted ascending, because
                // BreakAtSpecifiedYLocations cuts from the bottom up.
                if (clp.YtoBreak.Count > 1)
                {
                    // With the constant hash code, Distinct keeps the first value of each close
                    // group in insertion order and drops the rest.
                    clp.YtoBreak = new List<double>(clp.YtoBreak.Distinct(new DoubleComparer()).ToList());
                }
                clp.YtoBreak.Sort();
            }
        }

        /// <summary>
        /// Splits each strip at its YtoBreak values, which must be sorted ascending. Each cut makes
        /// a piece from the previous cut line up to the new one, and a final piece runs from the
        /// last cut to the strip top. Concentrated-load reinforcement is passed through unchanged.
        /// Every resulting piece is then assigned the curve segment that contains both of its end
        /// strains.
        /// </summary>
        public List<CurviLinearPolygon> BreakAtSpecifiedYLocations(List<CurviLinearPolygon> _clPolygons, double e0, double phi, out bool OutSideMaterialCurve)
        {
            // Stays false unless a piece's end strain falls outside its material's whole padded
            // curve.
            OutSideMaterialCurve = false;
            List<CurviLinearPolygon> newCLPols = new List<CurviLinearPolygon>();

            // A shallow copy of the list: strip objects are shared with the input, so uncut strips
            // in the result are the caller's own objects.
            foreach (CurviLinearPolygon pol in _clPolygons)
            {
                newCLPols.Add(pol);
            }

            List<CurviLinearPolygon> NewBrokenParts = new List<CurviLinearPolygon>();
            List<int> IndecesToRemove = new List<int>();

            // Position of clp in newCLPols, collected for strips that get cut so they can be
            // removed afterwards.
            int clpIndex = -1;
            foreach (CurviLinearPolygon clp in newCLPols)
            {
                clpIndex++;

                if (clp.IsReinforcementAndHandleAsConcLoad) continue;

                // The first piece starts at the strip's bottom corners; each cut then moves these
                // up to the cut's corners.
                Point P1 = clp.Point1.Clone();
                Point P2 = clp.Point2.Clone();

                // Right and left corners of the latest cut; after the loop they are the lower
                // corners of the final piece.
                Point p34 = null;
                Point p44 = null;
                if (clp.YtoBreak.Count > 0)
                {
                    // Indices are added in ascending order, which the removal loop below depends
                    // on.
                    IndecesToRemove.Add(clpIndex);
                }
                foreach (double yi in clp.YtoBreak)
                {
                    // A horizontal line at yi spanning the full x range of the created strips.
                    // Intersecting it with the left and right sides gives the corner points of the
                    // cut.
                    Segment LL = new Segment(new Point(clPcr.minx, yi), new Point(clPcr.maxx, yi), SegmentType.Straight, null);
                    Point _P = null;
                    Point _P2 = null;
                    bool insideline;
                    bool onEdge;

                    // A corner is taken only when SegmentLineIntersection returns true and
                    // insideline is false; otherwise p44 keeps its earlier value, which is null
                    // before the first cut.
                    if (Tools.SegmentLineIntersection(clp.LeftSegment, LL, out _P, out _P2, out insideline, true, true, false, out onEdge) && !insideline)
                    {
                        // Either output point may carry the crossing; the first non-null one is
                        // used.
                        if (_P == null)
                            p44 = _P2;
                        else
                            p44 = _P;
                    }
                    if (Tools.SegmentLineIntersection(clp.RightSegment, LL, out _P, out _P2, out insideline, true, true, false, out onEdge) && !insideline)
                    {
                        if (_P == null)
                            p34 = _P2;
                        else
                            p34 = _P;
                    }

                    // Each piece copies the parent's background flag, material, arc data, D5 and
                    // D6, so curved sides stay described by the parent's arcs.
                    CurviLinearPolygon newClp = new CurviLinearPolygon();
                    newClp.IsBackground = clp.IsBackground;
                    newClp.Point1 = P1.Clone();
                    newClp.Point2 = P2.Clone();
                    newClp.Point3 = p34.Clone();
                    newClp.Point4 = p44.Clone();
                    newClp.MaterialIndex = clp.MaterialIndex;
                    newClp.LeftSideCurved = clp.LeftSideCurved;
                    newClp.LeftArcCenter = clp.LeftArcCenter;
                    newClp.RightSideCurved = clp.RightSideCurved;
                    newClp.RightArcCenter = clp.RightArcCenter;
                    newClp.D5 = clp.D5;
                    newClp.D6 = clp.D6;
                    NewBrokenParts.Add(newClp);

                    // The next piece starts where this one ends, so the pieces tile the strip
                    // without gaps.
                    P1 = p44.Clone();
                    P2 = p34.Clone();
                }
                // The final piece runs from the last cut up to the strip's own top corners.
                if (clp.YtoBreak.Count > 0)
                {
                    CurviLinearPolygon newClp = new CurviLinearPolygon();
                    newClp.IsBackground = clp.IsBackground;
                    newClp.Point1 = p44.Clone();
                    newClp.Point2 = p34.Clone();
                    newClp.Point3 = clp.Point3.Clone();
                    newClp.Point4 = clp.Point4.Clone();
                    newClp.MaterialIndex = clp.MaterialIndex;
                    newClp.LeftSideCurved = clp.LeftSideCurved;
                    newClp.LeftArcCenter = clp.LeftArcCenter;
                    newClp.RightSideCurved = clp.RightSideCurved;
                    newClp.RightArcCenter = clp.RightArcCenter;
                    newClp.D5 = clp.D5;
                    newClp.D6 = clp.D6;
                    NewBrokenParts.Add(newClp);
                }
            }

            // IndecesToRemove is in ascending order. Each RemoveAt shifts the later items down by
            // one, hence the offset ii.
            int ii = 0;
            foreach (int index in IndecesToRemove)
            {
                newCLPols.RemoveAt(index - ii);
                ii++;
            }

            // Pieces are appended after all uncut strips, so the output order differs from the
            // input order; callers that need a fixed order rebuild it themselves.
            newCLPols.AddRange(NewBrokenParts);

            // Every strip, cut or not, gets its MaterialSegmentIndex refreshed for this strain
            // plane.
            foreach (CurviLinearPolygon cl in newCLPols)
            {
                Material mat = analysisModel.Materials[cl.MaterialIndex];
                double eleft = e0 + phi * cl.Point1.y;
                double eright = e0 + phi * cl.Point3.y;
                // Only eleft is compared with the curve start and only eright with the curve end.
                // With padded curves from -10 to +10, this flag needs strains beyond that range.
                if (eleft < mat.StressStrainCurve[0].eStart)
                {
                    OutSideMaterialCurve = true;
                }
                if (eright > mat.StressStrainCurve[mat.StressStrainCurve.Count - 1].eEnd)
                {
                    OutSideMaterialCurve = true;
                }
                // End strains within 1e-11 of a segment boundary are snapped onto it. A piece cut
                // exactly at a boundary then still fits inside one segment despite rounding, and
                // gets a MaterialSegmentIndex.
                foreach (StressStrainSegment sss in mat.StressStrainCurve)
                {
                    if (Math.Abs(eleft - sss.eStart) <= 0.000000000010)
                    {
                        eleft = sss.eStart;
                    }
                    if (Math.Abs(eleft - sss.eEnd) <= 0.000000000010)
                    {
                        eleft = sss.eEnd;
                    }
                    if (Math.Abs(eright - sss.eStart) <= 0.000000000010)
                    {
                        eright = sss.eStart;
                    }
                    if (Math.Abs(eright - sss.eEnd) <= 0.000000000010)
                    {
                        eright = sss.eEnd;
                    }

                    // The loop does not stop at a match, so the last segment holding both ends
                    // wins. A piece touching a shared boundary fits both neighbours and keeps the
                    // later one. With no match, MaterialSegmentIndex keeps its earlier value.
                    if (sss.eStart <= eleft && sss.eEnd >= eleft && sss.eStart <= eright && sss.eEnd >= eright)
                    {
                        cl.MaterialSegmentIndex = sss.index;
                    }
                }
            }

            return newCLPols;
        }

        /// <summary>
        /// Returns false as soon as one strip's end strains fall on padding or steep segments, and
        /// true when every strip passes. Strips are cloned first, though the checks only read them.
        /// </summary>
        bool CheckIfCrossSectionIsAdequate(List<CurviLinearPolygon> _clPolygons, double e0, double phi)
        {
            List<CurviLinearPolygon> newCLPols = new List<CurviLinearPolygon>();
            foreach (CurviLinearPolygon pol in _clPolygons)
            {
                // Clones are made, so nothing below changes the caller's strips.
                newCLPols.Add(pol.Clone());
            }

            foreach (CurviLinearPolygon cl in newCLPols)
            {
                Material mat = analysisModel.Materials[cl.MaterialIndex];
                // Strain at the bottom and top of the piece on the plane e0 + phi*y.
                double eleft = e0 + phi * cl.Point1.y;
                double eright = e0 + phi * cl.Point3.y;

                // With IgnoreCompressivePart, any reinforcement strip that has one end at zero or
                // compressive strain skips all remaining checks for that strip.
                if
                (mat.Type == Material.MaterialType.Reinforcement &&
                 analysisModel.AnalysisParams.AnalysisParams_ReinforcementData.IgnoreCompressivePart &&
                 (eleft <= 0 ||
                 eright <= 0))
                {
                    continue;
                }

                // A strain on a zero-stress padding segment means the fibre lies beyond its own
                // material's curve. This is accepted only when the material sets
                // AllowStrainsOutsideCurve.
                if (!mat.AllowStrainsOutsideCurve)
                {
                    if (mat.BelongsToZeroStressDummySegment(eleft) || mat.BelongsToZeroStressDummySegment(eright))
                    {
                        return false;
                    }
                }

                // Indices 1 and Count-2 are the outermost segments that are not steep end
                // segments, so this rejects any strain that reaches into them. For phi < 0 strain
                // falls with y, so Point3 carries the lowest strain and Point1 the highest; for
                // phi >= 0 the roles swap.
                if (phi < 0)
                {
                    if (eright < mat.StressStrainCurve[1].eStart)
                    {
                        return false;
                    }
                    else if (eleft > mat.StressStrainCurve[mat.StressStrainCurve.Count - 2].eEnd)
                    {
                        return false;
                    }
                }
                else
                {
                    if (eleft < mat.StressStrainCurve[1].eStart)
                    {
                        return false;
                    }
                    else if (eright > mat.StressStrainCurve[mat.StressStrainCurve.Count - 2].eEnd)
                    {
                        return false;
                    }
                }
            }

            return true;
        }

        public List<CurviLinearPolygon> Preproccessing(bool parallel, double theta)
        {
            // Public wrapper that also stores the allowed strain range in min_strain and
            // max_strain, which Find_e0 and Find_e0_Parallel read. Call it before any e0 search.
            return PreproccessingOfCrossSection(parallel, theta, out min_strain, out max_strain);
        }

        /// <summary>
        /// Axial cases trace axial force against uniform strain, bending cases trace moment against
        /// curvature for one angle. Each variation repeats the run per value and adds one curve to
        /// res.values.
        /// </summary>
        public MomentForce_CurvatureStrainResults MomentCurvature(LoadCaseMomentCurvature lCase)
        {
            MomentForce_CurvatureStrainResults res = new MomentForce_CurvatureStrainResults(lCase.Name);
            res.values = new List<SingleMomentForce_CurvatureStrainCurve>();

            // Axial deformation needs no angle, so both branches preprocess at theta 0.
            if (lCase.Type == LoadCaseMomentCurvature.MomentCurvatureType.Axial)
            {
                if (lCase.Variation == LoadCaseMomentCurvature.ValueToVary.NoVariation)
                {
                    List<double> e_phis = new List<double>();
                    List<double> forces = new List<double>();
                    List<NeutralAxisInformation> NAIs = new List<NeutralAxisInformation>();

                    SingleMomentForce_CurvatureStrainCurve curvatureCurveForNegativePhi;
                    double Nneg_, Mzneg_, Myneg_;
                    // The negative branch is computed first. Its points come out from zero
                    // outward, so reversing them gives ascending strain, and appending the
                    // positive branch then forms one continuous curve. Both branches start at zero
                    // strain, so that point appears twice in the joined list.
                    curvatureCurveForNegativePhi = AxialDeformationCurve(-analysisModel.CalculationParams.de, Preproccessing(true, 0), out Nneg_, out Mzneg_, out Myneg_);
                    curvatureCurveForNegativePhi.e_phi_values.Reverse();
                    curvatureCurveForNegativePhi.Force_Moment_values.Reverse();
                    curvatureCurveForNegativePhi.NeutralAxisInfo.Reverse();
                    // Copies are taken now, so reversing and negating the branch's own lists
                    // further down leaves the stored curve unchanged.
                    e_phis = new List<double>(curvatureCurveForNegativePhi.e_phi_values);
                    forces = new List<double>(curvatureCurveForNegativePhi.Force_Moment_values);
                    NAIs = new List<NeutralAxisInformation>(curvatureCurveForNegativePhi.NeutralAxisInfo);

                    SingleMomentForce_CurvatureStrainCurve curvatureCurveForPositivePhi;
                    double Npos_, Mzpos_, Mypos_;
                    // Each branch gets fresh strips from its own preprocessing call, so cuts made
                    // by one branch cannot affect the other.
                    curvatureCurveForPositivePhi = AxialDeformationCurve(analysisModel.CalculationParams.de, Preproccessing(true, 0), out Npos_, out Mzpos_, out Mypos_);
                    e_phis.AddRange(curvatureCurveForPositivePhi.e_phi_values);
                    forces.AddRange(curvatureCurveForPositivePhi.Force_Moment_values);
                    NAIs.AddRange(curvatureCurveForPositivePhi.NeutralAxisInfo);

                    SingleMomentForce_CurvatureStrainCurve res1 = new SingleMomentForce_CurvatureStrainCurve();
                    List<double> xs = new List<double>();
                    List<double> ys = new List<double>();
                    xs.AddRange(curvatureCurveForPositivePhi.e_phi_values);
                    ys.AddRange(curvatureCurveForPositivePhi.Force_Moment_values);
                    Point p;
                    // Only the positive branch is fitted here; the ultimate point is its last
                    // accepted state.
                    if (BilinearizeCurve(xs, ys, lCase.SecondBranch_BilinearizedSlope, out p))
                    {
                        res1.BilinearizationSuccessful = true;
                        res1.BilinearizationPoint_Positive = p.Clone();
                        res1.UltimatePoint_Positive = new Point(xs[xs.Count - 1], ys[ys.Count - 1]);
                    }
                    else
                    {
                        res1.BilinearizationSuccessful = false;
                    }

                    // Reversed back and sign-flipped, so the negative branch has the same shape as
                    // the positive one for bilinearisation. The fitted points are negated again
                    // when stored.
                    curvatureCurveForNegativePhi.e_phi_values.Reverse(); //Since plotting NM diagram depens of both curves, it's better to have reversed curves to create a nice looking diagram
                    curvatureCurveForNegativePhi.Force_Moment_values.Reverse();
                    xs = new List<double>();
                    ys = new List<double>();
                    for (int i = 1; i <= curvatureCurveForNegativePhi.e_phi_values.Count; i++)
                    {
                        curvatureCurveForNegativePhi.e_phi_values[i - 1] = curvatureCurveForNegativePhi.e_phi_values[i - 1] * (-1);
                        curvatureCurveForNegativePhi.Force_Moment_values[i - 1] = curvatureCurveForNegativePhi.Force_Moment_values[i - 1] * (-1);
                    }
                    xs.AddRange(curvatureCurveForNegativePhi.e_phi_values);
                    ys.AddRange(curvatureCurveForNegativePhi.Force_Moment_values);
                    // The negative fit runs only if the positive one succeeded, so
                    // BilinearizationSuccessful ends true only when both fits succeed.
                    if (res1.BilinearizationSuccessful && BilinearizeCurve(xs, ys, lCase.SecondBranch_BilinearizedSlope, out p))
                    {
                        res1.BilinearizationSuccessful = true;
                        // The fit ran on sign-flipped data, so its corner is flipped back to the
                        // negative quadrant.
                        res1.BilinearizationPoint_Negative = new Point(-p.x, -p.y);
                        res1.UltimatePoint_Negative = new Point(-xs[xs.Count - 1], -ys[ys.Count - 1]);
                    }
                    else
                    {
                        res1.BilinearizationSuccessful = false;
                    }

                    // Copies of the joined lists from both branches, from most negative to most
                    // positive.
                    res1.e_phi_values = new List<double>(e_phis);
                    res1.Force_Moment_values = new List<double>(forces);
                    res1.NeutralAxisInfo = new List<NeutralAxisInformation>(NAIs);
                    res.values.Add(res1);
                }
                else if (lCase.Variation == LoadCaseMomentCurvature.ValueToVary.ReinforcementRatio)
                {
                    // anMCopy is a clone whose polygons are replaced by the normalised design set.
                    // The live polygon list is swapped for each ratio and restored after the loop.
                    AnalysisModel anMCopy = (AnalysisModel)(analysisModel.Clone());
                    // Keeps a reference to the original list so it can be put back after the loop.
                    List<Polygon> polygonsBeforeRatios = analysisModel.Polygons;
                    // FindInitialPolygonsForRCDesign also rescales GrowFactor on the live polygons
                    // it is given, while the returned copies get the new radii.
                    anMCopy.Polygons = FindInitialPolygonsForRCDesign(analysisModel.Polygons);

                    double As_constant, As_variable;
                    // Areas come from the normalised copy, so As_variable is the variable bar area
                    // when delta is 1.
                    FindReinfArea(anMCopy, out As_constant, out As_variable);
                    double As_concrete = FindConcreteArea(anMCopy);
                    double delta = 0;
                    foreach (double desiredRatio in lCase.ReinforcementRatioValues)
                    {
                        delta = 0;
                        // Variable bars scale their radius by delta, so their area scales by
                        // delta^2. Solving ratio*Ac = As_const + delta^2*As_var: ratio 0.02, Ac
                        // 0.16, As_const 0.0008, As_var 0.0016 give num 1.5 and delta 1.2247. With
                        // num <= 0, delta is 0 and the reported ratio is the fixed bars alone.
                        double num = (desiredRatio * As_concrete - As_constant) / As_variable;
                        if (num > 0)
                        {
                            delta = Math.Sqrt(num);
                        }
                        // Overwrites the live polygon list through the field, not the property, so
                        // setAnalysisModel does not run again for each ratio.
                        _analysisModel.Polygons = FindPolygonsAfterReinfScale(delta, anMCopy.Polygons);
                        {
                            List<double> e_phis = new List<double>();
                            List<double> forces = new List<double>();
                            List<NeutralAxisInformation> NAIs = new List<NeutralAxisInformation>();

                            SingleMomentForce_CurvatureStrainCurve curvatureCurveForNegativePhi;
                            double Nneg_, Mzneg_, Myneg_;
                            curvatureCurveForNegativePhi = AxialDeformationCurve(-analysisModel.CalculationParams.de, Preproccessing(true, 0), out Nneg_, out Mzneg_, out Myneg_);
                            curvatureCurveForNegativePhi.e_phi_values.Reverse();
                            curvatureCurveForNegativePhi.Force_Moment_values.Reverse();
                            curvatureCurveForNegativePhi.NeutralAxisInfo.Reverse();
                            e_phis = new List<double>(curvatureCurveForNegativePhi.e_phi_values);
                            forces = new List<double>(curvatureCurveForNegativePhi.Force_Moment_values);
                            NAIs = new List<NeutralAxisInformation>(curvatureCurveForNegativePhi.NeutralAxisInfo);

                            SingleMomentForce_CurvatureStrainCurve curvatureCurveForPositivePhi;
                            double Npos_, Mzpos_, Mypos_;
                            curvatureCurveForPositivePhi = AxialDeformationCurve(analysisModel.CalculationParams.de, Preproccessing(true, 0), out Npos_, out Mzpos_, out Mypos_);
                            e_phis.AddRange(curvatureCurveForPositivePhi.e_phi_values);
                            forces.AddRange(curvatureCurveForPositivePhi.Force_Moment_values);
                            NAIs.AddRange(curvatureCurveForPositivePhi.NeutralAxisInfo);

                            SingleMomentForce_CurvatureStrainCurve res1 = new SingleMomentForce_CurvatureStrainCurve();
                            List<double> xs = new List<double>();
                            List<double> ys = new List<double>();
                            xs.AddRange(curvatureCurveForPositivePhi.e_phi_values);
                            ys.AddRange(curvatureCurveForPositivePhi.Force_Moment_values);
                            Point p;
                            if (BilinearizeCurve(xs, ys, lCase.SecondBranch_BilinearizedSlope, out p))
                            {
                                res1.BilinearizationSuccessful = true;
                                res1.BilinearizationPoint_Positive = p.Clone();
                                res1.UltimatePoint_Positive = new Point(xs[xs.Count - 1], ys[ys.Count - 1]);
                            }
                            else
                            {
                                res1.BilinearizationSuccessful = false;
                            }

                            curvatureCurveForNegativePhi.e_phi_values.Reverse(); //For a nice looking curve
                            curvatureCurveForNegativePhi.Force_Moment_values.Reverse();
                            xs = new List<double>();
                            ys = new List<double>();
                            for (int i = 1; i <= curvatureCurveForNegativePhi.e_phi_values.Count; i++)
                            {
                                curvatureCurveForNegativePhi.e_phi_values[i - 1] = curvatureCurveForNegativePhi.e_phi_values[i - 1] * (-1);
                                curvatureCurveForNegativePhi.Force_Moment_values[i - 1] = curvatureCurveForNegativePhi.Force_Moment_values[i - 1] * (-1);
                            }
                            xs.AddRange(curvatureCurveForNegativePhi.e_phi_values);
                            ys.AddRange(curvatureCurveForNegativePhi.Force_Moment_values);
                            if (res1.BilinearizationSuccessful && BilinearizeCurve(xs, ys, lCase.SecondBranch_BilinearizedSlope, out p))
                            {
                                res1.BilinearizationSuccessful = true;
                                res1.BilinearizationPoint_Negative = new Point(-p.x, -p.y);
                                res1.UltimatePoint_Negative = new Point(-xs[xs.Count - 1], -ys[ys.Count - 1]);
                            }
                            else
                            {
                                res1.BilinearizationSuccessful = false;
                            }

                            // A ratio below what the fixed bars already give is reported as the
                            // fixed-bar ratio, rounded to 4 digits, instead of the requested
                            // value.
                            if (num > 0)
                            {
                                res1.value = desiredRatio;
                            }
                            else
                            {
                                res1.value = Math.Round(As_constant / As_concrete, 4);
                            }

                            res1.e_phi_values = new List<double>(e_phis);
                            res1.Force_Moment_values = new List<double>(forces);
                            res1.NeutralAxisInfo = new List<NeutralAxisInformation>(NAIs);
                            res.values.Add(res1);
                        }
                    }
                    // Puts the original polygon list back; the padded materials are not changed by
                    // this loop.
                    _analysisModel.Polygons = polygonsBeforeRatios;
                }
            }
            else
            {
                // Stays 0 for any other type, which keeps the curvature in the unrotated frame.
                double thetaRad = 0;
                if (lCase.Type == LoadCaseMomentCurvature.MomentCurvatureType.AboutY)
                {
                    // Angles are given in degrees. Example: CustomAngle 30 gives pi/6 for AboutY
                    // and 2*pi/3 for AboutZ, 90 degrees further.
                    thetaRad = (Math.PI * lCase.CustomAngle) / 180;
                }
                else if (lCase.Type == LoadCaseMomentCurvature.MomentCurvatureType.AboutZ)
                {
                    thetaRad = (Math.PI * (lCase.CustomAngle + 90)) / 180;
                }

                if (lCase.Variation == LoadCaseMomentCurvature.ValueToVary.NoVariation)
                {
                    List<double> e_phis = new List<double>();
                    List<double> forces = new List<double>();
                    List<NeutralAxisInformation> NAIs = new List<NeutralAxisInformation>();

                    SingleMomentForce_CurvatureStrainCurve curvatureCurveForNegativePhi;
                    // Zero axial force; the final moment outputs of the walk are discarded, and
                    // only the recorded curve is used.
                    curvatureCurveForNegativePhi = MomentCurvatureCurve(0, thetaRad, -analysisModel.CalculationParams.dphi, out _, out _, Preproccessing(true, thetaRad));

                    curvatureCurveForNegativePhi.e_phi_values.Reverse();
                    curvatureCurveForNegativePhi.Force_Moment_values.Reverse();
                    curvatureCurveForNegativePhi.NeutralAxisInfo.Reverse();
                    // Element-by-element copies, the same as taking new lists from the reversed
                    // branch.
                    foreach (double e_phi in curvatureCurveForNegativePhi.e_phi_values)
                    {
                        e_phis.Add(e_phi);
                    }
                    foreach (double force in curvatureCurveForNegativePhi.Force_Moment_values)
                    {
                        forces.Add(force);
                    }
                    foreach (NeutralAxisInformation NAi in curvatureCurveForNegativePhi.NeutralAxisInfo)
                    {
                        NAIs.Add(NAi);
                    }

                    SingleMomentForce_CurvatureStrainCurve curvatureCurveForPositivePhi;
                    // The positive walk runs on fresh strips for the same angle.
                    curvatureCurveForPositivePhi = MomentCurvatureCurve(0, thetaRad, analysisModel.CalculationParams.dphi, out _, out _, Preproccessing(true, thetaRad));
                    e_phis.AddRange(curvatureCurveForPositivePhi.e_phi_values);
                    forces.AddRange(curvatureCurveForPositivePhi.Force_Moment_values);
                    NAIs.AddRange(curvatureCurveForPositivePhi.NeutralAxisInfo);



                    SingleMomentForce_CurvatureStrainCurve res1 = new SingleMomentForce_CurvatureStrainCurve();
                    List<double> xs = new List<double>();
                    List<double> ys = new List<double>();

                    xs.AddRange(curvatureCurveForPositivePhi.e_phi_values);
                    ys.AddRange(curvatureCurveForPositivePhi.Force_Moment_values);
                    Point p;
                    if (BilinearizeCurve(xs, ys, lCase.SecondBranch_BilinearizedSlope, out p))
                    {
                        res1.BilinearizationSuccessful = true;
                        res1.BilinearizationPoint_Positive = p.Clone();
                        res1.UltimatePoint_Positive = new Point(xs[xs.Count - 1], ys[ys.Count - 1]);
                    }
                    else
                    {
                        res1.BilinearizationSuccessful = false;
                    }

                    // The negative branch is restored to increasing distance from zero and
                    // sign-flipped, so it is fitted like the positive one.
                    curvatureCurveForNegativePhi.e_phi_values.Reverse(); //For a nice looking curve
                    curvatureCurveForNegativePhi.Force_Moment_values.Reverse();
                    xs = new List<double>();
                    ys = new List<double>();
                    for (int i = 1; i <= curvatureCurveForNegativePhi.e_phi_values.Count; i++)
                    {
                        curvatureCurveForNegativePhi.e_phi_values[i - 1] = curvatureCurveForNegativePhi.e_phi_values[i - 1] * (-1);
                        curvatureCurveForNegativePhi.Force_Moment_values[i - 1] = curvatureCurveForNegativePhi.Force_Moment_values[i - 1] * (-1);
                    }
                    xs.AddRange(curvatureCurveForNegativePhi.e_phi_values);
                    ys.AddRange(curvatureCurveForNegativePhi.Force_Moment_values);
                    if (res1.BilinearizationSuccessful && BilinearizeCurve(xs, ys, lCase.SecondBranch_BilinearizedSlope, out p))
                    {
                        res1.BilinearizationSuccessful = true;
                        res1.BilinearizationPoint_Negative = new Point(-p.x, -p.y);
                        res1.UltimatePoint_Negative = new Point(-xs[xs.Count - 1], -ys[ys.Count - 1]);
                    }
                    else
                    {
                        res1.BilinearizationSuccessful = false;
                    }

                    res1.e_phi_values = new List<double>(e_phis);
                    res1.Force_Moment_values = new List<double>(forces);
                    res1.NeutralAxisInfo = new List<NeutralAxisInformation>(NAIs);
                    res.values.Add(res1);
                }
                else if (lCase.Variation == LoadCaseMomentCurvature.ValueToVary.AxialForce)
                {
                    // One curve per requested axial force; the force is held fixed along the
                    // curvature walk by the e0 search inside MomentCurvatureCurve.
                    foreach (double NxcT_value in lCase.AxialForceValues)
                    {
                        List<double> e_phis = new List<double>();
                        List<double> forces = new List<double>();
                        List<NeutralAxisInformation> NAIs = new List<NeutralAxisInformation>();

                        SingleMomentForce_CurvatureStrainCurve curvatureCurveForNegativePhi;
                        curvatureCurveForNegativePhi = MomentCurvatureCurve(NxcT_value, thetaRad, -analysisModel.CalculationParams.dphi, out _, out _, Preproccessing(true, thetaRad));

                        curvatureCurveForNegativePhi.e_phi_values.Reverse();
                        curvatureCurveForNegativePhi.Force_Moment_values.Reverse();
                        curvatureCurveForNegativePhi.NeutralAxisInfo.Reverse();
                        foreach (double e_phi in curvatureCurveForNegativePhi.e_phi_values)
                        {
                            e_phis.Add(e_phi);
                        }
                        foreach (double force in curvatureCurveForNegativePhi.Force_Moment_values)
                        {
                            forces.Add(force);
                        }
                        foreach (NeutralAxisInformation NAi in curvatureCurveForNegativePhi.NeutralAxisInfo)
                        {
                            NAIs.Add(NAi);
                        }

                        SingleMomentForce_CurvatureStrainCurve curvatureCurveForPositivePhi;
                        curvatureCurveForPositivePhi = MomentCurvatureCurve(NxcT_value, thetaRad, analysisModel.CalculationParams.dphi, out _, out _, Preproccessing(true, thetaRad));
                        e_phis.AddRange(curvatureCurveForPositivePhi.e_phi_values);
                        forces.AddRange(curvatureCurveForPositivePhi.Force_Moment_values);
                        NAIs.AddRange(curvatureCurveForPositivePhi.NeutralAxisInfo);


                        SingleMomentForce_CurvatureStrainCurve res1 = new SingleMomentForce_CurvatureStrainCurve();
                        List<double> xs = new List<double>();
                        List<double> ys = new List<double>();

                        xs.AddRange(curvatureCurveForPositivePhi.e_phi_values);
                        ys.AddRange(curvatureCurveForPositivePhi.Force_Moment_values);

                        Point p;
                        if (BilinearizeCurve(xs, ys, lCase.SecondBranch_BilinearizedSlope, out p))
                        {
                            res1.BilinearizationSuccessful = true;
                            res1.BilinearizationPoint_Positive = p.Clone();
                            res1.UltimatePoint_Positive = new Point(xs[xs.Count - 1], ys[ys.Count - 1]);
                        }
                        else
                        {
                            res1.BilinearizationSuccessful = false;
                        }

                        curvatureCurveForNegativePhi.e_phi_values.Reverse(); //For a nice looking curve
                        curvatureCurveForNegativePhi.Force_Moment_values.Reverse();
                        xs = new List<double>();
                        ys = new List<double>();
                        for (int i = 1; i <= curvatureCurveForNegativePhi.e_phi_values.Count; i++)
                        {
                            curvatureCurveForNegativePhi.e_phi_values[i - 1] = curvatureCurveForNegativePhi.e_phi_values[i - 1] * (-1);
                            curvatureCurveForNegativePhi.Force_Moment_values[i - 1] = curvatureCurveForNegativePhi.Force_Moment_values[i - 1] * (-1);
                        }
                        xs.AddRange(curvatureCurveForNegativePhi.e_phi_values);
                        ys.AddRange(curvatureCurveForNegativePhi.Force_Moment_values);
                        if (res1.BilinearizationSuccessful && BilinearizeCurve(xs, ys, lCase.SecondBranch_BilinearizedSlope, out p))
                        {
                            res1.BilinearizationSuccessful = true;
                            res1.BilinearizationPoint_Negative = new Point(-p.x, -p.y);
                            res1.UltimatePoint_Negative = new Point(-xs[xs.Count - 1], -ys[ys.Count - 1]);
                        }
                        else
                        {
                            res1.BilinearizationSuccessful = false;
                        }

                        // The value of each curve is the axial force it was traced under.
                        res1.value = NxcT_value;
                        res1.e_phi_values = new List<double>(e_phis);
                        res1.Force_Moment_values = new List<double>(forces);
                        res1.NeutralAxisInfo = new List<NeutralAxisInformation>(NAIs);
                        res.values.Add(res1);
                    }
                }
                else if (lCase.Variation == LoadCaseMomentCurvature.ValueToVary.ReinforcementRatio)
                {
                    // Same ratio handling as in the axial branch, but here each ratio produces a
                    // curvature walk at zero axial force.
                    AnalysisModel anMCopy = (AnalysisModel)(analysisModel.Clone());
                    List<Polygon> polygonsBeforeRatios = analysisModel.Polygons;
                    anMCopy.Polygons = FindInitialPolygonsForRCDesign(analysisModel.Polygons);

                    double As_constant, As_variable;
                    FindReinfArea(anMCopy, out As_constant, out As_variable);
                    double As_concrete = FindConcreteArea(anMCopy);
                    double delta = 0;
                    foreach (double desiredRatio in lCase.ReinforcementRatioValues)
                    {
                        delta = 0;
                        double num = (desiredRatio * As_concrete - As_constant) / As_variable;
                        if (num > 0)
                        {
                            delta = Math.Sqrt(num);
                        }
                        // Written through the field, so setAnalysisModel does not run again and
                        // the materials are not padded a second time.
                        _analysisModel.Polygons = FindPolygonsAfterReinfScale(delta, anMCopy.Polygons);

                        List<double> e_phis = new List<double>();
                        List<double> forces = new List<double>();
                        List<NeutralAxisInformation> NAIs = new List<NeutralAxisInformation>();

                        SingleMomentForce_CurvatureStrainCurve curvatureCurveForNegativePhi;
                        curvatureCurveForNegativePhi = MomentCurvatureCurve(0, thetaRad, -analysisModel.CalculationParams.dphi, out _, out _, Preproccessing(true, thetaRad));

                        curvatureCurveForNegativePhi.e_phi_values.Reverse();
                        curvatureCurveForNegativePhi.Force_Moment_values.Reverse();
                        curvatureCurveForNegativePhi.NeutralAxisInfo.Reverse();
                        foreach (double e_phi in curvatureCurveForNegativePhi.e_phi_values)
                        {
                            e_phis.Add(e_phi);
                        }
                        foreach (double force in curvatureCurveForNegativePhi.Force_Moment_values)
                        {
                            forces.Add(force);
                        }
                        foreach (NeutralAxisInformation NAi in curvatureCurveForNegativePhi.NeutralAxisInfo)
                        {
                            NAIs.Add(NAi);
                        }

                        SingleMomentForce_CurvatureStrainCurve curvatureCurveForPositivePhi;
                        curvatureCurveForPositivePhi = MomentCurvatureCurve(0, thetaRad, analysisModel.CalculationParams.dphi, out _, out _, Preproccessing(true, thetaRad));
                        e_phis.AddRange(curvatureCurveForPositivePhi.e_phi_values);
                        forces.AddRange(curvatureCurveForPositivePhi.Force_Moment_values);
                        NAIs.AddRange(curvatureCurveForPositivePhi.NeutralAxisInfo);


                        SingleMomentForce_CurvatureStrainCurve res1 = new SingleMomentForce_CurvatureStrainCurve();
                        List<double> xs = new List<double>();
                        List<double> ys = new List<double>();

                        xs.AddRange(curvatureCurveForPositivePhi.e_phi_values);
                        ys.AddRange(curvatureCurveForPositivePhi.Force_Moment_values);
                        Point p;
                        if (BilinearizeCurve(xs, ys, lCase.SecondBranch_BilinearizedSlope, out p))
                        {
                            res1.BilinearizationSuccessful = true;
                            res1.BilinearizationPoint_Positive = p.Clone();
                            res1.UltimatePoint_Positive = new Point(xs[xs.Count - 1], ys[ys.Count - 1]);
                        }
                        else
                        {
                            res1.BilinearizationSuccessful = false;
                        }

                        curvatureCurveForNegativePhi.e_phi_values.Reverse(); //For a nice looking curve
                        curvatureCurveForNegativePhi.Force_Moment_values.Reverse();
                        xs = new List<double>();
                        ys = new List<double>();
                        for (int i = 1; i <= curvatureCurveForNegativePhi.e_phi_values.Count; i++)
                        {
                            curvatureCurveForNegativePhi.e_phi_values[i - 1] = curvatureCurveForNegativePhi.e_phi_values[i - 1] * (-1);
                            curvatureCurveForNegativePhi.Force_Moment_values[i - 1] = curvatureCurveForNegativePhi.Force_Moment_values[i - 1] * (-1);
                        }
                        xs.AddRange(curvatureCurveForNegativePhi.e_phi_values);
                        ys.AddRange(curvatureCurveForNegativePhi.Force_Moment_values);
                        if (res1.BilinearizationSuccessful && BilinearizeCurve(xs, ys, lCase.SecondBranch_BilinearizedSlope, out p))
                        {
                            res1.BilinearizationSuccessful = true;
                            res1.BilinearizationPoint_Negative = new Point(-p.x, -p.y);
                            res1.UltimatePoint_Negative = new Point(-xs[xs.Count - 1], -ys[ys.Count - 1]);
                        }
                        else
                        {
                            res1.BilinearizationSuccessful = false;
                        }

                        if (num > 0)
                        {
                            res1.value = desiredRatio;
                        }
                        else
                        {
                            res1.value = Math.Round(As_constant / As_concrete, 4);
                        }

                        res1.e_phi_values = new List<double>(e_phis);
                        res1.Force_Moment_values = new List<double>(forces);
                        res1.NeutralAxisInfo = new List<NeutralAxisInformation>(NAIs);
                        res.values.Add(res1);
                    }
                    // Restores the original polygons once all ratios are done.
                    _analysisModel.Polygons = polygonsBeforeRatios;
                }

            }



            return res;
        }

        /// <summary>
        /// Walks the curvature away from zero in steps of dphi, holding the axial force Nx by
        /// solving for e0 at each step. When a trial fails (overstrain, an inadequate section, or
        /// no e0 found), the step is halved and the last good curvature is kept. The walk ends when
        /// the step shrinks below 1e-6 or MaxIterations is reached. The sign of dphi chooses the
        /// branch.
        /// </summary>
        SingleMomentForce_CurvatureStrainCurve MomentCurvatureCurve(double Nx, double theta, double dphi, out double Myc, out double Mzc, List<CurviLinearPolygon> CLPolygonsList)
        {

            SingleMomentForce_CurvatureStrainCurve res = new SingleMomentForce_CurvatureStrainCurve();
            res.e_phi_values = new List<double>();
            res.Force_Moment_values = new List<double>();
            res.NeutralAxisInfo = new List<NeutralAxisInformation>();

            // The remainder keeps the sign of theta, so a negative angle stays negative.
            theta %= (2 * Math.PI);
            Myc = 0;
            Mzc = 0;


            // Smallest step worth trying after a failure. Example: dphi 0.001 falls below it after
            // 10 halvings, since 0.001/1024 is about 9.8e-7.
            double accuracy = 0.000001;


            // Starting at -dphi makes the first trial curvature exactly zero.
            double phi_cur = -Math.Sign(dphi) * Math.Abs(dphi);

            bool OverStrained = false;

            double Mzc_cur = 0;
            double Myc_cur = 0;

            int counter_phi_while = 0;
            int counter_detailedPhi = 0;
            // After a success the walk always goes on. After a failure it goes on only while the
            // halved step still exceeds accuracy. MaxIterations caps both cases.
            while (((!OverStrained) || (OverStrained && Math.Abs(dphi) > Math.Abs(accuracy))) && (counter_phi_while < analysisModel.CalculationParams.MaxIterations))
            {
                counter_detailedPhi++;
                counter_phi_while++;
                // Trial curvature one step beyond the last accepted one; it is only kept if the
                // plane passes every check.
                double phi_forChecking = phi_cur + dphi;

                bool bConverged;
                // Solves e0 so the axial force stays Nx at this curvature. It reads min_strain and
                // max_strain, which must come from the preprocessing of these strips.
                double e0 = Find_e0_Parallel(Nx, phi_forChecking, theta, out bConverged, CLPolygonsList);
                // The result of this call is not used.
                AxialForceError(-0.0004, Nx, phi_forChecking, CLPolygonsList);

                // Cuts are made on the caller's strips, then new piece lists are built from them
                // for the checks and integration.
                FindYLocationsToBreak(CLPolygonsList, e0, phi_forChecking, false);
                bool OutSideMaterialCurve;
                List<CurviLinearPolygon> ModifiedCLPols = BreakAtSpecifiedYLocations(CLPolygonsList, e0, phi_forChecking, out OutSideMaterialCurve);

                bool adequate = true;
                // Adequacy is only checked for a converged e0; without convergence the trial is
                // marked failed a few lines below anyway.
                if (bConverged)
                {
                    adequate = CheckIfCrossSectionIsAdequate(ModifiedCLPols, e0, phi_forChecking);
                }

                double MaxStress_forChecking, MinStress_forChecking;
                OverStrained = !adequate || CheckForConventionalFailure(ModifiedCLPols, e0, phi_forChecking, out MinStress_forChecking, out MaxStress_forChecking);
                if (!bConverged)
                {
                    OverStrained = true;
                }

                bool resultsSaved = false;
                if (!OverStrained)
                {
                    Mzc_cur = 0;
                    Myc_cur = 0;
                    // One slot per piece, so parallel bodies write separate indices and the sums
                    // are taken after the loop.
                    double[] _SumNj = new double[ModifiedCLPols.Count];
                    double[] _SumMyj = new double[ModifiedCLPols.Count];
                    double[] _SumMzj = new double[ModifiedCLPols.Count];

                    // Each strip gets its own cloned material list and its own StressResultants,
                    // so the Parallel.For bodies share no mutable state. Results go into per-index
                    // arrays that are summed after the loop.
                    List<Material>[] stripMaterials = new List<Material>[ModifiedCLPols.Count];
                    double[] stripPhis = new double[ModifiedCLPols.Count];
                    double[] stripE0s = new double[ModifiedCLPols.Count];
                    for (int i = 1; i <= ModifiedCLPols.Count; i++)
                    {
                        stripMaterials[i - 1] = new List<Material>();
                        foreach (Material mat in analysisModel.Materials)
                        {
                            stripMaterials[i - 1].Add(mat.Clone());
                        }
                        stripPhis[i - 1] = phi_forChecking;
                        stripE0s[i - 1] = e0;
                    }
                    
                    // Parallel.For's upper bound is exclusive, so i runs from 1 to Count and
                    // indexes with i - 1.
                    Parallel.For(1, ModifiedCLPols.Count + 1, (i) =>
                    {
                        StressResultants strresultants = new StressResultants();
                        strresultants.Materials = stripMaterials[i - 1];
                        strresultants.phi = stripPhis[i - 1];
                        strresultants.e0 = stripE0s[i - 1];
                        CurviLinearPolygon CLPol = ModifiedCLPols[i - 1];
                        strresultants.Get_b_values(CLPol);
                        strresultants.Integrations(CLPol, false);
                        _SumNj[i - 1] = strresultants.Nx_j(CLPol);
                        _SumMyj[i - 1] = strresultants.My_j(CLPol);
                        // Mz_j is negated here, as in every integration loop of this class.
                        _SumMzj[i - 1] = -(strresultants.Mz_j(CLPol));
                    });
                    // The sum of My_j is stored as Mzc_cur and the negated Mz_j sum as Myc_cur;
                    // TransformMoments at the end receives them in that order.
                    Mzc_cur = _SumMyj.Sum();
                    Myc_cur = _SumMzj.Sum();

                    res.e_phi_values.Add(phi_forChecking);
                    // Mzc_cur, the My_j sum, is the moment recorded against curvature.
                    res.Force_Moment_values.Add(Mzc_cur);
                    res.NeutralAxisInfo.Add(new NeutralAxisInformation(e0, phi_forChecking, theta));
                    resultsSaved = true;
                }

                if (OverStrained)
                {
                    if (resultsSaved)
                    {
                        res.e_phi_values.RemoveAt(res.e_phi_values.Count - 1);
                        res.Force_Moment_values.RemoveAt(res.Force_Moment_values.Count - 1);
                        res.NeutralAxisInfo.RemoveAt(res.NeutralAxisInfo.Count - 1);
                    }
                    // A failed trial keeps phi_cur where it was and retries with half the step.
                    dphi /= 2;
                }
                else
                {
                    // Accepted: the next trial starts from here.
                    phi_cur = phi_forChecking;
                }
            }

            // Moments of the last accepted plane, rotated back by -theta.
            Tools.TransformMoments(-theta, Mzc_cur, Myc_cur, out Myc, out Mzc);
            return res;
        }

        /// <summary>
        /// Arguments for Get_s_forPhi, which the root finder calls with phi alone. s() fills them
        /// before each curvature search, and MomentCurvatureCurve2 writes _Myc, _Mzc and _e0 back
        /// for the caller.
        /// </summary>
        double _Nx, _theta, _T1, _T2, _Myc0, _Mzc0;
        List<CurviLinearPolygon> _CLPolygonsList, CLPols_PlasticModuli;
        double _Myc, _Mzc;
        double _e0;
        /// <summary>
        /// Rough bound on the curvature magnitude, set once by DeformedConfiguration before the
        /// angle search; s() starts its feasibility halving from it.
        /// </summary>
        double AbsmaxPhi_estimation;
        /// <summary>
        /// Moment tolerance for the current load case, relative to the load's overall size; s()
        /// passes half of it to the root finder.
        /// </summary>
        double tol_deformed;

        /// <summary>
        /// Target and reference values for s(): the axial force, the remaining moment (T1, T2), the
        /// moments of the zero-curvature state, and the e0 and phi that s() found last.
        /// </summary>
        double NxcT_ToFind_theta_cur;
        double T1_ToFind_theta_cur;
        double T2_ToFind_theta_cur;
        double My0_ToFind_theta_cur;
        double Mz0_ToFind_theta_cur;
        double e0_ToFind_theta_cur;
        double phi_ToFind_theta_cur;

        /// <summary>
        /// Adapter that gives the root finder a one-argument function over phi; everything else
        /// comes from the fields s() set.
        /// </summary>
        double Get_s_forPhi(double phi)
        {
            return MomentCurvatureCurve2(phi, _Nx, _theta, _T1, _T2, _Myc0, _Mzc0, _CLPolygonsList, out _Myc, out _Mzc, out _e0);
        }

        /// <summary>
        /// Residual for the curvature root search. It is the magnitude of the moment change from
        /// (Myc0, Mzc0) minus the target magnitude sqrt(T1^2 + T2^2). The residual is multiplied by
        /// sign(phi), so it changes sign in the same direction on both branches. The e0 it found is
        /// reported through the out parameter e0.
        /// </summary>
        double MomentCurvatureCurve2(double phi, double Nx, double theta, double T1, double T2, double Myc0, double Mzc0, List<CurviLinearPolygon> CLPolygonsList, out double _Myc, out double _Mzc, out double e0)
        {
            //Finding phi fo Mz, My, My = SQRT(Myc_diff^2+Mzc_diff^2) = SQRT(T1^2+T2^2)
            _Myc = 0;
            _Mzc = 0;

            theta %= (2 * Math.PI);
            double Myc_cur = 0;
            double Mzc_cur = 0;
            // Despite the name, this is the target moment magnitude, the square root of the sum of
            // squares.
            double MomentsSquareSum = Math.Sqrt(T1 * T1 + T2 * T2);
            double diffOfFoundMomentsFromTargetMoments = 0;
            bool bConverged;
            // The convergence flag is not checked here; the residual is formed from whatever e0
            // comes back.
            e0 = Find_e0_Parallel(Nx, phi, theta, out bConverged, CLPolygonsList);

            FindYLocationsToBreak(CLPolygonsList, e0, phi, false);
            bool OutSideMaterialCurve;
            List<CurviLinearPolygon> ModifiedCLPols = BreakAtSpecifiedYLocations(CLPolygonsList, e0, phi, out OutSideMaterialCurve);

            Myc_cur = 0;
            Mzc_cur = 0;

            double _e0 = e0;
            double[] _SumNj = new double[ModifiedCLPols.Count];
            double[] _SumMyj = new double[ModifiedCLPols.Count];
            double[] _SumMzj = new double[ModifiedCLPols.Count];

            List<Material>[] stripMaterials = new List<Material>[ModifiedCLPols.Count];
            double[] stripPhis = new double[ModifiedCLPols.Count];
            double[] stripE0s = new double[ModifiedCLPols.Count];
            for (int i = 1; i <= ModifiedCLPols.Count; i++)
            {
                stripMaterials[i - 1] = new List<Material>();
                foreach (Material mat in analysisModel.Materials)
                {
                    stripMaterials[i - 1].Add(mat.Clone());
                }
                stripPhis[i - 1] = phi;
                stripE0s[i - 1] = _e0;
            }

            // Same per-piece layout as in MomentCurvatureCurve: cloned materials per strip and one
            // result slot per piece.
            Parallel.For(1, ModifiedCLPols.Count + 1, (i) =>
            {
                StressResultants strresultants = new StressResultants();
                strresultants.Materials = stripMaterials[i - 1];
                strresultants.phi = stripPhis[i - 1];
                strresultants.e0 = stripE0s[i - 1];
                CurviLinearPolygon CLPol = ModifiedCLPols[i - 1];
                strresultants.Get_b_values(CLPol);
                strresultants.Integrations(CLPol, false);
                _SumNj[i - 1] = strresultants.Nx_j(CLPol);
                _SumMyj[i - 1] = strresultants.My_j(CLPol);
                _SumMzj[i - 1] = -(strresultants.Mz_j(CLPol));
            });
            Myc_cur = _SumMyj.Sum();
            Mzc_cur = _SumMzj.Sum();

            // Unlike MomentCurvatureCurve, the sums go to TransformMoments in My, Mz order.
            Tools.TransformMoments(-theta, Myc_cur, Mzc_cur, out _Myc, out _Mzc);

            // Change of moment from the zero-curvature state. Example: reference (0, 0), found
            // (30, 40) and target T1 30, T2 40 give 50 - 50 = 0.
            double T1_cur = _Myc - Myc0;
            double T2_cur = _Mzc - Mzc0;
            diffOfFoundMomentsFromTargetMoments = Math.Sqrt(T1_cur * T1_cur + T2_cur * T2_cur);
            // Math.Sign(0) is 0, which would hide the residual, so at zero curvature it is
            // returned without sign.
            if (phi == 0)
            {
                return diffOfFoundMomentsFromTargetMoments - MomentsSquareSum;
            }
            else
            {
                return Math.Sign(phi) * (diffOfFoundMomentsFromTargetMoments - MomentsSquareSum);
            }
        }

        /// <summary>
        /// Moments for a curvature at axial force Nx, in the rotated frame. Where no e0 is found, or
        /// the strain plane fails (ConvFailure, as FindMaxMinPhi judges it), both are zero and it
        /// returns false.
        /// </summary>
        bool GetMomentsForPhi(double phi, double Nx, double theta, List<CurviLinearPolygon> CLPolygonsList, out double My, out double Mz)
        {
            // Uses the serial Find_e0. Reached from UltimateStrengthAnalysis, which
            // Interaction_general_MM and Full3DInteraction_general run inside parallel loops.
            theta %= (2 * Math.PI);
            bool bConverged;
            double e0 = Find_e0(Nx, phi, theta, out bConverged, CLPolygonsList);
            FindYLocationsToBreak(CLPolygonsList, e0, phi, false);
            bool OutSideMaterialCurve;
            List<CurviLinearPolygon> ModifiedCLPols = BreakAtSpecifiedYLocations(CLPolygonsList, e0, phi, out OutSideMaterialCurve);

            // Shares the model's materials instead of clones; the integration loop below is
            // serial.
            StressResultants strresultants = new StressResultants();
            strresultants.Materials = analysisModel.Materials;
            strresultants.phi = phi;
            strresultants.e0 = e0;
            My = 0;
            Mz = 0;
            // ConvFailure cuts the strips itself, so it gets the uncut list; the moments are then
            // integrated over the pieces cut above.
            if (!bConverged || ConvFailure(CLPolygonsList, e0, phi)) return false;
            foreach (CurviLinearPolygon CLPol in ModifiedCLPols)
            {
                strresultants.Get_b_values(CLPol);
                strresultants.Integrations(CLPol, false);
                My = My + strresultants.My_j(CLPol);
                Mz = Mz + (-strresultants.Mz_j(CLPol));
            }
            return true;
        }

        /// <summary>
        /// Finds the largest positive and most negative curvature that still pass ConvFailure at
        /// axial force N. Each side steps out from 0 by 0.3, halving the step after each failure
        /// and advancing after each success. A side stops when the step is small relative to the
        /// current curvature, or smaller than 1e-21. The result is the last trial curvature, which
        /// may be one that failed.
        /// </summary>
        void FindMaxMinPhi(bool parallel, double N, double theta, List<CurviLinearPolygon> CLPolygonsList, double acuraccyRelative, out double maxPhi, out double minPhi)
        {
            // Clones keep the trial cuts made during the search off the caller's strips.
            List<CurviLinearPolygon> _clPolygons = new List<CurviLinearPolygon>();
            foreach (CurviLinearPolygon clp in CLPolygonsList)
            {
                _clPolygons.Add(clp.Clone());
            }

            maxPhi = 0;
            minPhi = 0;

            bool bConverged;

            double dx = 0.3;
            double oldx = 0;
            bool failure = false;
            dx = 0.3;
            oldx = 0;
            double newx = 1;
            // newx starts at 1, so the relative test |dx/newx| does not divide by zero on entry.
            while ((failure) || (Math.Abs(dx / newx) > acuraccyRelative))
            {
                // Example with failure beyond 0.5 and relative accuracy 0.05: trials 0.3 ok, 0.6
                // fail, 0.45 ok, 0.6 fail, 0.525 fail, 0.4875 ok, 0.525 fail, 0.50625 fail,
                // 0.496875 ok; then 0.009375/0.496875 is under 0.05, so maxPhi is 0.496875.
                newx = oldx + dx;
                double e0;
                if (parallel)
                {
                    e0 = Find_e0_Parallel(N, newx, theta, out bConverged, _clPolygons);
                }
                else
                {
                    e0 = Find_e0(N, newx, theta, out bConverged, _clPolygons);
                }

                // A trial fails when no e0 is found or when the plane breaks a curve limit or a
                // conventional limit.
                failure = !bConverged || ConvFailure(_clPolygons, e0, newx);

                if (!failure)
                {
                    oldx = newx;
                }
                else
                {
                    dx = dx / 2;
                }

                // Recorded after every trial, success or not, which is why the result can be a
                // failed curvature.
                maxPhi = newx;
                // Stops a search whose step has shrunk to nothing while trials keep failing.
                if (Math.Abs(dx) <= 0.000000000000000000001)
                {
                    break;
                }
            }

            // The negative side starts again from zero with a negative step; newx is reset to 1
            // for the same reason as before.
            dx = -0.3;
            oldx = 0;
            failure = false;
            newx = 1;
            while ((failure) || (Math.Abs(dx / newx) > acuraccyRelative))
            {
                newx = oldx + dx;

                double e0;
                if (parallel)
                {
                    e0 = Find_e0_Parallel(N, newx, theta, out bConverged, _clPolygons);
                }
                else
                {
                    e0 = Find_e0(N, newx, theta, out bConverged, _clPolygons);
                }

                // The same failure rule as on the positive side.
                failure = !bConverged || ConvFailure(_clPolygons, e0, newx);

                if (!failure)
                {
                    oldx = newx;
                }
                else
                {
                    dx = dx / 2;
                }

                minPhi = newx;
                if (Math.Abs(dx) <= 0.000000000000000000001)
                {
                    break;
                }
            }
        }

        /// <summary>
        /// Same outward search as FindMaxMinPhi, but the only limits are the steep end segments
        /// (indices 1 and Count-2) and convergence. Conventional failure and the zero-stress checks
        /// do not apply, so the result is a wider bound.
        /// </summary>
        void FindMaxMinPhi_wholeSScurve_ecxept_hard_segments(bool parallel, double N, double theta, List<CurviLinearPolygon> CLPolygonsList, double acuraccyRelative, out double maxPhi, out double minPhi)
        {
            // Works on clones for the same reason as FindMaxMinPhi.
            List<CurviLinearPolygon> _clPolygons = new List<CurviLinearPolygon>();
            foreach (CurviLinearPolygon clp in CLPolygonsList)
            {
                _clPolygons.Add(clp.Clone());
            }

            maxPhi = 0;
            minPhi = 0;

            bool bConverged;

            double dx = 0.3;
            double oldx = 0;
            bool failure = false;
            dx = 0.3;
            oldx = 0;
            double newx = 1;
            while ((failure) || (Math.Abs(dx / newx) > acuraccyRelative))
            {
                newx = oldx + dx;
                double e0;
                if (parallel)
                {
                    e0 = Find_e0_Parallel(N, newx, theta, out bConverged, _clPolygons);
                }
                else
                {
                    e0 = Find_e0(N, newx, theta, out bConverged, _clPolygons);
                }

                bool exceeding = false;
                // The strips are cut for this plane so each piece's end strains can be compared
                // with the curve limits.
                FindYLocationsToBreak(_clPolygons, e0, newx, false);
                bool OutSideMaterialCurve;
                foreach (CurviLinearPolygon pol in BreakAtSpecifiedYLocations(_clPolygons, e0, newx, out OutSideMaterialCurve))
                {
                    Material mat = analysisModel.Materials[pol.MaterialIndex];

                    double eleft = e0 + newx * pol.Point1.y;
                    double eright = e0 + newx * pol.Point3.y;
                    // Same direction logic as CheckIfCrossSectionIsAdequate: for negative
                    // curvature Point3 holds the lowest strain and Point1 the highest.
                    if (newx < 0)
                    {
                        if (eright < mat.StressStrainCurve[1].eStart)
                        {
                            exceeding = true;
                            break;
                        }
                        else if (eleft > mat.StressStrainCurve[mat.StressStrainCurve.Count - 2].eEnd)
                        {
                            exceeding = true;
                            break;
                        }
                    }
                    else
                    {
                        if (eleft < mat.StressStrainCurve[1].eStart)
                        {
                            exceeding = true;
                            break;
                        }
                        else if (eright > mat.StressStrainCurve[mat.StressStrainCurve.Count - 2].eEnd)
                        {
                            exceeding = true;
                            break;
                        }
                    }
                }

                // Both operands are already computed, so the non-short-circuit | gives the same
                // result as ||.
                failure = !bConverged | exceeding;

                if (!failure)
                {
                    oldx = newx;
                }
                else
                {
                    dx = dx / 2;
                }

                maxPhi = newx;
                if (Math.Abs(dx) <= 0.000000000000000000001)
                {
                    break;
                }
            }

            dx = -0.3;
            oldx = 0;
            failure = false;
            newx = 1;
            while ((failure) || (Math.Abs(dx / newx) > acuraccyRelative))
            {
                newx = oldx + dx;

                double e0;
                if (parallel)
                {
                    e0 = Find_e0_Parallel(N, newx, theta, out bConverged, _clPolygons);
                }
                else
                {
                    e0 = Find_e0(N, newx, theta, out bConverged, _clPolygons);
                }
                bool exceeding = false;
                // Same cut-and-compare test as the positive side, now for negative curvature.
                FindYLocationsToBreak(_clPolygons, e0, newx, false);
                bool OutSideMaterialCurve;
                foreach (CurviLinearPolygon pol in BreakAtSpecifiedYLocations(_clPolygons, e0, newx, out OutSideMaterialCurve))
                {
                    Material mat = analysisModel.Materials[pol.MaterialIndex];

                    double eleft = e0 + newx * pol.Point1.y;
                    double eright = e0 + newx * pol.Point3.y;
                    if (newx < 0)
                    {
                        if (eright < mat.StressStrainCurve[1].eStart)
                        {
                            exceeding = true;
                            break;
                        }
                        else if (eleft > mat.StressStrainCurve[mat.StressStrainCurve.Count - 2].eEnd)
                        {
                            exceeding = true;
                            break;
                        }
                    }
                    else
                    {
                        if (eleft < mat.StressStrainCurve[1].eStart)
                        {
                            exceeding = true;
                            break;
                        }
                        else if (eright > mat.StressStrainCurve[mat.StressStrainCurve.Count - 2].eEnd)
                        {
                            exceeding = true;
                            break;
                        }
                    }
                }

                failure = !bConverged | exceeding;

                if (!failure)
                {
                    oldx = newx;
                }
                else
                {
                    dx = dx / 2;
                }

                minPhi = newx;
                if (Math.Abs(dx) <= 0.000000000000000000001)
                {
                    break;
                }
            }
        }


        /// <summary>
        /// Allowed e0 range from the last PreproccessingOfCrossSection call that stored it (through
        /// Preproccessing, DeformedConfiguration or StrainPlaneConfiguration). Both start at 0. The
        /// range depends only on the material curves, so the angle does not matter.
        /// </summary>
        double min_strain, max_strain;

        /// <summary>
        /// True when the plane is outside the usable curve or fails a conventional limit.
        /// </summary>
        bool ConvFailure(List<CurviLinearPolygon> CLPolygonsList, double e0, double phi)
        {
            bool OutSideMaterialCurve;
            // ConvFailure cuts the strips it is given, so its callers pass uncut lists.
            FindYLocationsToBreak(CLPolygonsList, e0, phi, false);
            List<CurviLinearPolygon> ModifiedCLPols = BreakAtSpecifiedYLocations(CLPolygonsList, e0, phi, out OutSideMaterialCurve);
            double Mzcu, MaxStress;
            return !CheckIfCrossSectionIsAdequate(ModifiedCLPols, e0, phi) || CheckForConventionalFailure(ModifiedCLPols, e0, phi, out Mzcu, out MaxStress);
        }

        /// <summary>
        /// Pure axial deformation (phi = 0). Uniform strain is stepped by de and the step is halved
        /// on failure, as in MomentCurvatureCurve. The out sums hold the resultants of the last
        /// state that did not fail, or zero if none passed.
        /// </summary>
        SingleMomentForce_CurvatureStrainCurve AxialDeformationCurve(double de, List<CurviLinearPolygon> CLPolygonsList, out double SumN, out double SumMy, out double SumMz)
        {
            SingleMomentForce_CurvatureStrainCurve res = new SingleMomentForce_CurvatureStrainCurve();
            res.e_phi_values = new List<double>();
            res.Force_Moment_values = new List<double>();
            res.NeutralAxisInfo = new List<NeutralAxisInformation>();

            SumN = 0;
            SumMy = 0;
            SumMz = 0;

            double accuracy = 0.000001;
            // Starting one step behind zero makes the first trial strain exactly zero, as in
            // MomentCurvatureCurve.
            double e0_cur = -Math.Sign(de) * Math.Abs(de);

            bool OverStrained = false;

            double NxcT_cur = 0;
            double Mzc_cur = 0;
            double Myc_cur = 0;

            int counter = 0;
            // Ends only after a failure with a step at most 1e-6, or at MaxIterations; success
            // alone never ends the walk.
            while (((!OverStrained) || (OverStrained && Math.Abs(de) > Math.Abs(accuracy))) && (counter < analysisModel.CalculationParams.MaxIterations))
            {
                counter++;
                double e0_cur_forChecking = e0_cur + de;
                NxcT_cur = 0;
                Myc_cur = 0;
                Mzc_cur = 0;

                bool OutSideMaterialCurve = false;
                // With phi 0 both end strains of a strip are equal, so no breakpoint can lie
                // strictly between them and no strip is cut; the call still refreshes YtoBreak and
                // segment indices.
                FindYLocationsToBreak(CLPolygonsList, e0_cur_forChecking, 0, false);
                List<CurviLinearPolygon> ModifiedCLPols = BreakAtSpecifiedYLocations(CLPolygonsList, e0_cur_forChecking, 0, out OutSideMaterialCurve);

                StressResultants strresultants = new StressResultants();
                // The model's own materials are shared, since this loop is serial.
                strresultants.Materials = analysisModel.Materials;
                strresultants.phi = 0;
                strresultants.e0 = e0_cur_forChecking;

                foreach (CurviLinearPolygon CLPol in ModifiedCLPols)
                {
                    strresultants.Get_b_values(CLPol);
                    strresultants.Integrations(CLPol, false);

                    NxcT_cur = NxcT_cur + strresultants.Nx_j(CLPol);
                    Myc_cur = Myc_cur + strresultants.My_j(CLPol);
                    Mzc_cur = Mzc_cur + (-strresultants.Mz_j(CLPol));
                }



                // The out variables of the failure check are discarded; only the pass or fail
                // result is used.
                OverStrained = !CheckIfCrossSectionIsAdequate(ModifiedCLPols, e0_cur_forChecking, 0) || CheckForConventionalFailure(ModifiedCLPols, e0_cur_forChecking, 0, out double minS, out double maxS);

                bool resultsSaved = false;
                if (!OverStrained)
                {
                    res.e_phi_values.Add(e0_cur_forChecking);
                    res.Force_Moment_values.Add(NxcT_cur);
                    res.NeutralAxisInfo.Add(new NeutralAxisInformation(e0_cur_forChecking, 0, 0));
                    resultsSaved = true;

                    // The out sums follow the last accepted state, so they describe the largest
                    // strain reached without failure.
                    SumN = NxcT_cur;
                    SumMy = Myc_cur;
                    SumMz = Mzc_cur;
                }

                if (OverStrained)
                {
                    if (resultsSaved)
                    {
                        res.e_phi_values.RemoveAt(res.e_phi_values.Count - 1);
                        res.Force_Moment_values.RemoveAt(res.Force_Moment_values.Count - 1);
                        res.NeutralAxisInfo.RemoveAt(res.NeutralAxisInfo.Count - 1);
                    }
                    // Halving is the same as in the curvature walk. Example: with de 0.4 the first
                    // step beyond zero almost surely fails, and the walk then closes in on the
                    // limit strain by halving.
                    de = de / 2;
                }
                else
                {
                    e0_cur = e0_cur_forChecking;
                }
            }

            return res;
        }

        /// <summary>
        /// Returns -My so that minimising it finds the largest positive moment; a plane that fails
        /// in GetMomentsForPhi gives 0.
        /// </summary>
        double f_MyPos(double phi, double Nx, double theta, List<CurviLinearPolygon> CLPolygonList)
        {
            double My, Mz;
            GetMomentsForPhi(phi, Nx, theta, CLPolygonList, out My, out Mz);
            return -My;
        }
        /// <summary>
        /// Returns My directly, so minimising it finds the most negative moment on the negative
        /// branch.
        /// </summary>
        double f_MyNeg(double phi, double Nx, double theta, List<CurviLinearPolygon> CLPolygonList)
        {
            double My, Mz;
            GetMomentsForPhi(phi, Nx, theta, CLPolygonList, out My, out Mz);
            return My;
        }

        /// <summary>
        /// Ultimate moment at axial force Nx. Brent's minimizer searches [0, maxPhi] on -My for the
        /// positive branch, and [minPhi, 0] on My for the negative branch, which only runs when
        /// OnlyForPositivePhi is false. If both curvature limits are essentially zero, all outputs
        /// are zero.
        /// </summary>
        public void UltimateStrengthAnalysis(bool OnlyForPositivePhi, List<CurviLinearPolygon> CLPolygonList, double Nx, double theta, out double Mycu, out double Mzcu, out double Mycu_neg, out double Mzcu_neg)
        {
            double maxPhi;
            double minPhi;
            // Serial limit search with 5% relative accuracy; these limits bound the moment search.
            FindMaxMinPhi(false, Nx, theta, CLPolygonList, 0.05, out maxPhi, out minPhi);

            // A section that already fails at zero curvature gets zero capacity in every
            // direction.
            if ((Math.Abs(maxPhi) <= 0.00000000000000000001) & (Math.Abs(minPhi) <= 0.00000000000000000001))
            {
                Mycu = 0;
                Mzcu = 0;
                Mycu_neg = 0;
                Mzcu_neg = 0;
            }
            else
            {
                double e_phiPos = 0;
                _BrentGlobalMinimizer brentGBPos = new _BrentGlobalMinimizer();
                double MycuPos, MzcuPos;
                // Brent's minimiser runs on [0, maxPhi] with tolerance 1e-8, and e_phiPos receives
                // the curvature of the optimum.
                double funcMinValue = -brentGBPos.Minimize(0, maxPhi, 0.00000001, f_MyPos, out e_phiPos, Nx, theta, CLPolygonList);
                // Recomputed at the optimum to get the Mz that goes with the best My.
                GetMomentsForPhi(e_phiPos, Nx, theta, CLPolygonList, out MycuPos, out MzcuPos);
                // The optimum My in the rotated frame is taken from the minimizer value, with its
                // sign restored, and then rotated back by -theta.
                Tools.TransformMoments(-theta, funcMinValue, MzcuPos, out Mycu, out Mzcu);

                double e_phiNeg = 0;
                Mycu_neg = 0;
                Mzcu_neg = 0;
                if (!OnlyForPositivePhi)
                {
                    double MycuNeg, MzcuNeg;
                    // f_MyNeg already returns My, so its minimum is used as is, without a sign
                    // change.
                    double funcMinValNeg = brentGBPos.Minimize(minPhi, 0.0, 0.00000001, f_MyNeg, out e_phiNeg, Nx, theta, CLPolygonList);
                    GetMomentsForPhi(e_phiNeg, Nx, theta, CLPolygonList, out MycuNeg, out MzcuNeg);
                    Tools.TransformMoments(-theta, funcMinValNeg, MzcuNeg, out Mycu_neg, out Mzcu_neg);
                }
            }
        }

        public double FindMaxN(List<CurviLinearPolygon> CLPolygonList, double theta, out double CorrespondingMy, out double CorrespondingMz)
        {
            double res1 = 0;

            // A uniform strain walk toward +0.4 ends at the largest tensile axial force the
            // section reaches; FindMinN does the same toward -0.4.
            AxialDeformationCurve(0.4, CLPolygonList, out res1, out CorrespondingMy, out CorrespondingMz);
            // theta is not read here; both extremes are taken from the strips as given.
            return res1;
        }

        public double FindMinN(List<CurviLinearPolygon> CLPolygonList, double theta, out double CorrespondingMy, out double CorrespondingMz)
        {
            double res1 = 0;

            // The walk toward -0.4 ends at the largest compressive axial force the section
            // reaches.
            AxialDeformationCurve(-0.4, CLPolygonList, out res1, out CorrespondingMy, out CorrespondingMz);

            return res1;
        }

        public InteractionResults Interaction_RCcodeBased(LoadCaseInteraction lCase)
        {

            InteractionResults res = new InteractionResults(lCase.Name);
            res.Type = lCase.Type;
            // NMy and NMz share one 3D computation and differ only in which moment component is
            // projected.
            if (lCase.Type == LoadCaseInteraction.InteractionType.NMy || lCase.Type == LoadCaseInteraction.InteractionType.NMz)
            {
                if (lCase.Variation == LoadCaseInteraction.ValueToVary.NoVariation)
                {
                    //Calculate
                    res.valuesPMM = new List<SingleInteractionCurvePMM>();

                    List<Point_phi> points = new List<Point_phi>();

                    // One N-M curve per angle, all with the strength reduction already applied.
                    List<SingleInteractionCurvePMM.InteractionMN> interMNs = Full3DInteraction_RCcodeBased();

                    foreach (SingleInteractionCurvePMM.InteractionMN interMN in interMNs)
                    {
                        for (int i = 1; i <= interMN.N_values.Count; i++)
                        {
                            if (lCase.Type == LoadCaseInteraction.InteractionType.NMy)
                            {
                                // Point_phi keeps the reduction factor with each point so it
                                // survives the hull step.
                                points.Add(new Point_phi(interMN.My_values[i - 1], interMN.N_values[i - 1], interMN.phiFactors[i - 1]));
                            }
                            else
                            {
                                points.Add(new Point_phi(interMN.Mz_values[i - 1], interMN.N_values[i - 1], interMN.phiFactors[i - 1]));
                            }

                        }
                    }
                    ConvexHull cHull = new ConvexHull();
                    // The hull of the projected points from all angles becomes the 2D interaction
                    // curve.
                    List<Point_phi> boundaryPointsOfConvex = cHull.ConvexHullPoints(points);

                    SingleInteractionCurvePMM newInteractionCurve;

                    newInteractionCurve = new SingleInteractionCurvePMM();
                    newInteractionCurve.InteractionSurface = new SingleInteractionCurvePMM.InteractionMN();
                    foreach (Point_phi pphi in boundaryPointsOfConvex)
                    {
                        if (lCase.Type == LoadCaseInteraction.InteractionType.NMy)
                        {
                            newInteractionCurve.InteractionSurface.My_values.Add(pphi.x);
                        }
                        else
                        {
                            newInteractionCurve.InteractionSurface.Mz_values.Add(pphi.x);
                        }
                        newInteractionCurve.InteractionSurface.N_values.Add(pphi.y);
                        newInteractionCurve.InteractionSurface.phiFactors.Add(pphi.phi);
                    }
                    // Nmax and Nmin are the first and last axial values of the first angle's
                    // curve.
                    newInteractionCurve.Nmax = interMNs[0].N_values[0];
                    newInteractionCurve.Nmin = interMNs[0].N_values[interMNs[0].N_values.Count - 1];

                    res.valuesPMM.Add(newInteractionCurve);
                }
                else if (lCase.Variation == LoadCaseInteraction.ValueToVary.ReinforcementRatio)
                {
                    // Same ratio handling as in MomentCurvature; here each ratio produces a whole
                    // interaction curve.
                    AnalysisModel anMCopy = (AnalysisModel)(analysisModel.Clone());
                    List<Polygon> polygonsBeforeRatios = analysisModel.Polygons;
                    anMCopy.Polygons = FindInitialPolygonsForRCDesign(analysisModel.Polygons);

                    double As_constant, As_variable;
                    FindReinfArea(anMCopy, out As_constant, out As_variable);
                    double As_concrete = FindConcreteArea(anMCopy);
                    double delta = 0;
                    res.valuesPMM = new List<SingleInteractionCurvePMM>();
                    foreach (double desiredRatio in lCase.ReinforcementRatioValues)
                    {
                        delta = 0;
                        double num = (desiredRatio * As_concrete - As_constant) / As_variable;
                        if (num > 0)
                        {
                            delta = Math.Sqrt(num);
                        }
                        // Written through the field, so the padded materials stay as they are and
                        // only the bar geometry changes.
                        _analysisModel.Polygons = FindPolygonsAfterReinfScale(delta, anMCopy.Polygons);

                        List<Point_phi> points = new List<Point_phi>();
                        List<SingleInteractionCurvePMM.InteractionMN> interMNs = Full3DInteraction_RCcodeBased();

                        foreach (SingleInteractionCurvePMM.InteractionMN interMN in interMNs)
                        {
                            for (int i = 1; i <= interMN.N_values.Count; i++)
                            {
                                if (lCase.Type == LoadCaseInteraction.InteractionType.NMy)
                                {
                                    points.Add(new Point_phi(interMN.My_values[i - 1], interMN.N_values[i - 1], interMN.phiFactors[i - 1]));
                                }
                                else
                                {
                                    points.Add(new Point_phi(interMN.Mz_values[i - 1], interMN.N_values[i - 1], interMN.phiFactors[i - 1]));
                                }

                            }
                        }
                        ConvexHull cHull = new ConvexHull();
                        List<Point_phi> boundaryPointsOfConvex = cHull.ConvexHullPoints(points);

                        SingleInteractionCurvePMM newInteractionCurve;

                        {
                            newInteractionCurve = new SingleInteractionCurvePMM();
                            newInteractionCurve.InteractionSurface = new SingleInteractionCurvePMM.InteractionMN();
                            foreach (Point_phi pphi in boundaryPointsOfConvex)
                            {
                                if (lCase.Type == LoadCaseInteraction.InteractionType.NMy)
                                {
                                    newInteractionCurve.InteractionSurface.My_values.Add(pphi.x);
                                }
                                else
                                {
                                    newInteractionCurve.InteractionSurface.Mz_values.Add(pphi.x);
                                }
                                newInteractionCurve.InteractionSurface.N_values.Add(pphi.y);
                                newInteractionCurve.InteractionSurface.phiFactors.Add(pphi.phi);
                            }
                            newInteractionCurve.Nmax = interMNs[0].N_values[0];
                            newInteractionCurve.Nmin = interMNs[0].N_values[interMNs[0].N_values.Count - 1];

                            if (num > 0)
                            {
                                newInteractionCurve.value = desiredRatio;
                            }
                            else
                            {
                                // A ratio below what the fixed bars alone give is reported as the
                                // fixed-bar ratio.
                                newInteractionCurve.value = Math.Round(As_constant / As_concrete, 4);
                            }

                            res.valuesPMM.Add(newInteractionCurve);
                        }
                    }
                    _analysisModel.Polygons = polygonsBeforeRatios;
                }


            }
            else if (lCase.Type == LoadCaseInteraction.InteractionType.MyMz)
            {
                if (lCase.Variation == LoadCaseInteraction.ValueToVary.NoVariation)
                {
                    res.valuesMM = new List<SingleInteractionCurveMM>();

                    SingleInteractionCurveMM.InteractionMM values;
                    // An My-Mz contour at zero axial force.
                    values = Interaction_RCcodeBased_MM(0);
                    SingleInteractionCurveMM newSingleInteractionCurve = new SingleInteractionCurveMM();
                    newSingleInteractionCurve.InteractionList = values;

                    res.valuesMM.Add(newSingleInteractionCurve);
                }
                else if (lCase.Variation == LoadCaseInteraction.ValueToVary.AxialForce)
                {
                    res.valuesMM = new List<SingleInteractionCurveMM>();
                    foreach (double N in lCase.AxialForceValues)
                    {
                        SingleInteractionCurveMM.InteractionMM values;
                        // One contour per requested axial force, each labelled with its force.
                        values = Interaction_RCcodeBased_MM(N);
                        SingleInteractionCurveMM newSingleInteractionCurve = new SingleInteractionCurveMM();
                        newSingleInteractionCurve.InteractionList = values;
                        newSingleInteractionCurve.value = N;

                        res.valuesMM.Add(newSingleInteractionCurve);
                    }
                }
                else if (lCase.Variation == LoadCaseInteraction.ValueToVary.ReinforcementRatio)
                {
                    AnalysisModel anMCopy = (AnalysisModel)(analysisModel.Clone());
                    List<Polygon> polygonsBeforeRatios = analysisModel.Polygons;
                    anMCopy.Polygons = FindInitialPolygonsForRCDesign(analysisModel.Polygons);

                    double As_constant, As_variable;
                    FindReinfArea(anMCopy, out As_constant, out As_variable);
                    double As_concrete = FindConcreteArea(anMCopy);
                    double delta = 0;
                    res.valuesMM = new List<SingleInteractionCurveMM>();
                    foreach (double desiredRatio in lCase.ReinforcementRatioValues)
                    {
                        delta = 0;
                        double num = (desiredRatio * As_concrete - As_constant) / As_variable;
                        if (num > 0)
                        {
                            delta = Math.Sqrt(num);
                        }
                        _analysisModel.Polygons = FindPolygonsAfterReinfScale(delta, anMCopy.Polygons);

                        SingleInteractionCurveMM.InteractionMM values;
                        values = Interaction_RCcodeBased_MM(0);
                        SingleInteractionCurveMM newSingleInteractionCurve = new SingleInteractionCurveMM();
                        newSingleInteractionCurve.InteractionList = values;

                        if (num > 0)
                        {
                            newSingleInteractionCurve.value = desiredRatio;
                        }
                        else
                        {
                            newSingleInteractionCurve.value = Math.Round(As_constant / As_concrete, 4);
                        }

                        res.valuesMM.Add(newSingleInteractionCurve);
                    }
                    _analysisModel.Polygons = polygonsBeforeRatios;
                }


            }

            return res;
        }

        internal List<SingleInteractionCurvePMM.InteractionMN> Full3DInteraction_RCcodeBased()
        {
            DateTime start = DateTime.Now;
            List<SingleInteractionCurvePMM.InteractionMN> res = new List<SingleInteractionCurvePMM.InteractionMN>();
            // Number of angles, spread evenly over one turn.
            int thetaIterations = analysisModel.CalculationParams.Interaction_RC_code_thetaIterations;
            List<CurviLinearPolygon>[] CLPolygonsList = new List<CurviLinearPolygon>[thetaIterations];
            for (int i = 1; i <= thetaIterations; i++)
            {
                // Angles run i*2*pi/n for i = 1..n, so the last one is a full turn, equivalent to
                // 0.
                double theta = i * 2 * Math.PI / (thetaIterations);
                // Preprocessing runs serially before the parallel loop, because each call writes
                // clPcr, min_strain, max_strain and the section bounds.
                CLPolygonsList[i - 1] = Preproccessing(true, theta);
            }

            SingleInteractionCurvePMM.InteractionMN[] interMN = new SingleInteractionCurvePMM.InteractionMN[thetaIterations];
            // Each angle writes only its own slot, so the list below stays in angle order whatever
            // order the threads finish in.
            Parallel.For(1, thetaIterations + 1, (i) =>
            {
                double theta = i * 2 * Math.PI / thetaIterations;
                interMN[i - 1] = Interaction_RCcodeBased_PMM(theta, CLPolygonsList[i - 1]);
            });


            for (int i = 1; i <= thetaIterations; i++)
            {
                res.Add(interMN[i - 1]);
            }
            TimeSpan TS = (DateTime.Now - start);

            return res;
        }

        /// <summary>
        /// Builds one code-based N-M curve for angle theta by sweeping the parameter r from 1 to
        /// max_rRoot through the strain regions of NeutralAxisLocations. Every point is scaled by
        /// its strength reduction factor.
        /// </summary>
        SingleInteractionCurvePMM.InteractionMN Interaction_RCcodeBased_PMM(double theta, List<CurviLinearPolygon> CLPols)
        {
            SingleInteractionCurvePMM.InteractionMN interMN = new SingleInteractionCurvePMM.InteractionMN();
            interMN.theta = theta;

            double h, static_d, yMax_conc, yMin_conc, yMax_reinfCenter, yMin_reinfCenter, yMax_reinf, yMin_reinf, YieldStrainLowerReinforcement, YieldStrainUpperReinforcement;
            // Section data in this angle's rotated frame: concrete extremes, bar extremes and the
            // yield strains of the extreme bars.
            FindConcreteSectionData(CLPols, out h, out static_d, out yMax_conc, out yMin_conc, out yMax_reinfCenter, out yMin_reinfCenter, out yMax_reinf, out yMin_reinf, out YieldStrainLowerReinforcement, out YieldStrainUpperReinforcement);
            double MaxCompressiveStrainConcBending, MaxCompressiveStrainConcAxial;
            // Bending and axial compressive strain limits of concrete, raised by the confinement
            // factors if any concrete is confined.
            getConcreteStrainValues(out MaxCompressiveStrainConcBending, out MaxCompressiveStrainConcAxial);
            // Smallest usable tensile strain of all bars; region boundaries 1 to 3 of the sweep
            // hold the lowest bar at it.
            double MaxTensileStrainReinf = GetTensile_esu_fromAllReinf(CLPols);

            // Reference values are computed only for AS 3600; other codes leave them at zero, and
            // their factor rules do not read them.
            double Mu0 = 0, Mud = 0, Nuo = 0, Nuot = 0, Nub = 0;
            if (analysisModel.RCRegulation.Regulation == ReinforcedConcreteCode.AS_3600_18)
            {
                calculate_Muo_Mud_AS3600(CLPols, theta, MaxCompressiveStrainConcBending, out Mu0, out Mud, out Nuo, out Nuot, out Nub);
            }

            // Negative (compressive) cap, or 0 for codes without one.
            double MaxCompressiveAxialForce_cariedByConcAndReinf = calculate_MaxCompressiveAxialForce_cariedByConcAndReinf();

            double max_rRoot = 6;
            // A nonzero capped compression means the sweep must stop at the r where the
            // concrete-plus-reinforcement force equals that cap. If the root is not found, the
            // full range up to 6 is kept.
            if (MaxCompressiveAxialForce_cariedByConcAndReinf != 0) //Pure Compression
            {
                double diffN_toFind_r = MaxCompressiveAxialForce_cariedByConcAndReinf;
                __BrentRootFinder brt_r = new __BrentRootFinder();
                // zbrent looks for r in [1, max_rRoot] where diffN_concReinf is zero, that is
                // where the concrete-plus-bar force equals the cap; the other arguments are passed
                // through to it.
                if (!brt_r.zbrent(
                    diffN_concReinf, 1, max_rRoot, out max_rRoot,
                    diffN_toFind_r,
                    CLPols, h, static_d, yMax_conc, yMin_conc, yMax_reinf, yMin_reinf, YieldStrainLowerReinforcement,
                    theta, MaxTensileStrainReinf, MaxCompressiveStrainConcBending, MaxCompressiveStrainConcAxial))
                {
                    max_rRoot = 6;
                }
            }

            // Root of the concrete-plus-reinforcement force equal to zero. When r first passes
            // this value it is replaced by the root, so the curve contains that point exactly.
            double r_MaxCompressiveRange = 6;
            // Target force zero for the concrete and bars together.
            double diffN_toFind_r2 = 0;
            __BrentRootFinder brt_r2 = new __BrentRootFinder();
            if (!brt_r2.zbrent(
                diffN_concReinf, 1, 6, out r_MaxCompressiveRange,
                diffN_toFind_r2,
                CLPols, h, static_d, yMax_conc, yMin_conc, yMax_reinf, yMin_reinf, YieldStrainLowerReinforcement,
                theta, MaxTensileStrainReinf, MaxCompressiveStrainConcBending, MaxCompressiveStrainConcAxial))
            {
                r_MaxCompressiveRange = 6;
            }


            bool crossedPureCompression = false;
            // Step counts per unit of r in each of the five regions; more steps give a denser
            // curve in that region.
            int steps_tension_region1 = analysisModel.CalculationParams.InteractionSteps_Region1_RCDesign;
            int steps_tension_region2 = analysisModel.CalculationParams.InteractionSteps_Region2_RCDesign;
            int steps_tension_region3 = analysisModel.CalculationParams.InteractionSteps_Region3_RCDesign;
            int steps_compression_4 = analysisModel.CalculationParams.InteractionSteps_Region4_RCDesign;
            int steps_compression_5 = analysisModel.CalculationParams.InteractionSteps_Region5_RCDesign;
            for (double r = 1; r <= max_rRoot; )
            {
                // Kept so the sweep can resume from here after an extra point is inserted.
                double r_lastOfLoop = r;
                bool addingForBalancePoint = false;
                if (!crossedPureCompression)
                {
                    if (r >= r_MaxCompressiveRange)
                    {
                        r = r_MaxCompressiveRange;
                        crossedPureCompression = true;
                        addingForBalancePoint = true;
                    }
                }
                // Each point is an unreduced plane solution in the global frame
                // (resultForcesInGlobalSystem is true).
                double _N, _My, _Mz, _e0, _phi, _NconcReinf;
                NeutralAxisLocations(CLPols, h, static_d, yMax_conc, yMin_conc, yMax_reinf, yMin_reinf, theta, r, MaxTensileStrainReinf, MaxCompressiveStrainConcBending, MaxCompressiveStrainConcAxial,
                    YieldStrainLowerReinforcement, true, out _N, out _My, out _Mz, out _e0, out _phi, out _NconcReinf);

                double multiplier;
                // At the end of the sweep the code's fixed compression factor is used, where one
                // is defined. Other codes fall back to calculate_PhiFactor.
                if (r == max_rRoot)
                {
                    if (analysisModel.RCRegulation.Regulation == ReinforcedConcreteCode.AASHTO_LRFD_2017)
                    {
                        // Each cast requires AnalysisParams to be the parameter class of the
                        // selected code.
                        multiplier = ((ANP_AASHTO_LRFD_2017)analysisModel.AnalysisParams).phi_CompressionControlled;
                    }
                    else if (analysisModel.RCRegulation.Regulation == ReinforcedConcreteCode.UBC97)
                    {
                        multiplier = ((ANP_UBC97)analysisModel.AnalysisParams).phi_AxialCompression_Or_AxialCompressionAndFlexure;
                    }
                    else if (analysisModel.RCRegulation.Regulation == ReinforcedConcreteCode.AS_3600_18)
                    {
                        multiplier = ((ANP_AS_3600_18)analysisModel.AnalysisParams).phi_CompressionControlled;
                    }
                    else if (analysisModel.RCRegulation.Regulation == ReinforcedConcreteCode.ACI_318_19)
                    {
                        multiplier = ((ANP_ACI_318_05)analysisModel.AnalysisParams).phi_CompressionControlled;
                    }
                    else if (analysisModel.RCRegulation.Regulation == ReinforcedConcreteCode.NZS_3101_2006)
                    {
                        multiplier = ((ANP_NZS_3101_06)analysisModel.AnalysisParams).phi_Compression;
                    }
                    else
                    {
                        multiplier = calculate_PhiFactor(_N, _My, _Mz, CLPols, theta, _phi, _e0, Mu0, Mud, Nuo, Nuot, Nub);
                    }
                }
                else
                {
                    multiplier = calculate_PhiFactor(_N, _My, _Mz, CLPols, theta, _phi, _e0, Mu0, Mud, Nuo, Nuot, Nub);
                }

                // Forces and moments are scaled by the factor, while e0 and phi are stored
                // unscaled.
                interMN.N_values.Add(multiplier * _N);
                interMN.My_values.Add(multiplier * _My);
                interMN.Mz_values.Add(multiplier * _Mz);
                interMN.phiFactors.Add(multiplier);
                interMN.e0_values.Add(_e0);
                interMN.phi_values.Add(_phi);

                // After the extra point, r goes back to the value it had on loop entry, and the
                // regular stepping resumes from there.
                if (addingForBalancePoint)
                {
                    r = r_lastOfLoop;
                }
                else if (r >= 1 && r < 2)
                {
                    // Example: 10 steps in region 1 move r through 1.0, 1.1, and so on up to 2.0,
                    // where region 2's step count takes over.
                    r += 1.0 / steps_tension_region1;
                }
                else if (r >= 2 && r < 3)
                {
                    r += 1.0 / steps_tension_region2;
                }
                else if (r >= 3 && r < 4)
                {
                    r += 1.0 / steps_tension_region3;
                }
                else if (r >= 4 && r < 5)
                {
                    r += 1.0 / steps_compression_4;
                }
                else if (r >= 5 && r <= 6)
                {
                    r += 1.0 / steps_compression_5;
                }

                // Rounding to 7 digits keeps repeated 1/steps additions landing exactly on the
                // region boundaries 2, 3, 4 and 5. Otherwise a boundary could be missed or visited
                // twice.
                r = Math.Round(r, 7);

                // When the stepping overshoots max_rRoot, it lands exactly on max_rRoot for one
                // last point. The exit condition is r_lastOfLoop already equal to max_rRoot.
                if ((r > max_rRoot) && (Math.Abs(r_lastOfLoop - max_rRoot) > 0.00001))
                {
                    // Example: max_rRoot 5.73 with steps of 0.1 from 5.7 gives 5.8, which is set
                    // to 5.73. That point is computed, the next step from 5.73 overshoots again,
                    // and since r_lastOfLoop now equals max_rRoot the loop exits.
                    r = max_rRoot;
                }
            }

            return interMN;
        }

        /// <summary>
        /// For each angle, finds the r whose strength-reduced axial force equals N. The factor is
        /// fixed for CSA. For the listed codes it is iterated, because the factor depends on the
        /// resulting plane. For other codes it is computed once after an unreduced solve.
        /// </summary>
        internal SingleInteractionCurveMM.InteractionMM Interaction_RCcodeBased_MM(double N)
        {
            SingleInteractionCurveMM.InteractionMM interMN = new SingleInteractionCurveMM.InteractionMM();
            int thetaIterations = analysisModel.CalculationParams.Interaction_RC_code_thetaIterations;

            // One slot per angle, filled by the parallel loop and copied into interMN in angle
            // order afterwards.
            double[] My = new double[thetaIterations];
            double[] Mz = new double[thetaIterations];
            double[] phi_factors = new double[thetaIterations];
            double[] phis = new double[thetaIterations];
            double[] e0s = new double[thetaIterations];
            double[] thetas = new double[thetaIterations];

            List<CurviLinearPolygon>[] CLPolygonsList = new List<CurviLinearPolygon>[thetaIterations];
            for (int i = 1; i <= thetaIterations; i++)
            {
                double theta = i * 2 * Math.PI / (thetaIterations);
                // Serial preprocessing, for the same reason as in Full3DInteraction_RCcodeBased.
                CLPolygonsList[i - 1] = Preproccessing(true, theta);
            }

            Parallel.For(1, thetaIterations + 1, (i) =>
            {
                double theta = i * 2 * Math.PI / thetaIterations;
                List<CurviLinearPolygon> CLPols = CLPolygonsList[i - 1];

                double h, static_d, yMax_conc, yMin_conc, yMax_reinfCenter, yMin_reinfCenter, yMax_reinf, yMin_reinf, YieldStrainLowerReinforcement, YieldStrainUpperReinforcement;
                FindConcreteSectionData(CLPols, out h, out static_d, out yMax_conc, out yMin_conc, out yMax_reinfCenter, out yMin_reinfCenter, out yMax_reinf, out yMin_reinf, out YieldStrainLowerReinforcement, out YieldStrainUpperReinforcement);
                double MaxCompressiveStrainConcBending, MaxCompressiveStrainConcAxial;
                getConcreteStrainValues(out MaxCompressiveStrainConcBending, out MaxCompressiveStrainConcAxial);
                double MaxTensileStrainReinf = GetTensile_esu_fromAllReinf(CLPols);

                double Mu0 = 0, Mud = 0, Nuo = 0, Nuot = 0, Nub = 0;
                if (analysisModel.RCRegulation.Regulation == ReinforcedConcreteCode.AS_3600_18)
                {
                    calculate_Muo_Mud_AS3600(CLPols, theta, MaxCompressiveStrainConcBending, out Mu0, out Mud, out Nuo, out Nuot, out Nub);
                }

                double _N = 0;
                double _My = 0;
                double _Mz = 0;
                double _phi = 0;
                double _e0 = 0;
                double NconcReinf = 0;
                double phiFactor = 0;
                // For CSA the factor is phi_m whatever the plane, so the unreduced force is N
                // divided by it. Example: N -1000 with phi_m 0.75 gives -1333.3.
                if (analysisModel.RCRegulation.Regulation == ReinforcedConcreteCode.CSA_A233_19)
                {
                    phiFactor = calculate_PhiFactor(0, 0, 0, CLPols, theta, 0, 0, Mu0, Mud, Nuo, Nuot, Nub);
                    double desiredAxial = N / phiFactor;

                    __BrentRootFinder brt = new __BrentRootFinder();
                    double r;
                    // The boolean result of zbrent is not checked; r is used as returned.
                    brt.zbrent(diffN, 1, 6, out r, desiredAxial, CLPols, h, static_d, yMax_conc, yMin_conc, yMax_reinf, yMin_reinf, YieldStrainLowerReinforcement, theta, MaxTensileStrainReinf, MaxCompressiveStrainConcBending, MaxCompressiveStrainConcAxial);
                    NeutralAxisLocations(CLPols, h, static_d, yMax_conc, yMin_conc, yMax_reinf, yMin_reinf, theta, r, MaxTensileStrainReinf, MaxCompressiveStrainConcBending, MaxCompressiveStrainConcAxial,
                        YieldStrainLowerReinforcement, true, out _N, out _My, out _Mz, out _e0, out _phi, out NconcReinf);
                }
                else if (analysisModel.RCRegulation.Regulation == ReinforcedConcreteCode.NZS_3101_2006 ||
                         analysisModel.RCRegulation.Regulation == ReinforcedConcreteCode.UBC97 ||
                         analysisModel.RCRegulation.Regulation == ReinforcedConcreteCode.AS_3600_18 ||
                         analysisModel.RCRegulation.Regulation == ReinforcedConcreteCode.AASHTO_LRFD_2017 ||
                         analysisModel.RCRegulation.Regulation == ReinforcedConcreteCode.ACI_318_19)
                {
                    double _phiFactor = 1;
                    double desiredN = N;
                    phiFactor = 2 * _phiFactor;

                    //Multiplier
                    int maxNumOfItr = 50;
                    int iterations = 0;
                    // Fixed-point iteration: solve for N/phiFactor, recompute the factor, and
                    // repeat until it changes by less than 1e-4, up to 50 rounds. Setting the
                    // start guess to twice the seed forces at least one pass.
                    while (Math.Abs(phiFactor - _phiFactor) > 0.0001)
                    {
                        iterations++;
                        if (iterations > maxNumOfItr)
                        {
                            break;
                        }
                        _phiFactor = phiFactor;
                        // Unreduced force that the next solve must carry so that, once multiplied
                        // by the current factor, it equals N.
                        double needed = desiredN / _phiFactor;
                        double desiredAxial = needed;
                        {
                            __BrentRootFinder brt = new __BrentRootFinder();
                            double r;
                            brt.zbrent(diffN, 1, 6, out r, desiredAxial, CLPols, h, static_d, yMax_conc, yMin_conc, yMax_reinf, yMin_reinf, YieldStrainLowerReinforcement, theta, MaxTensileStrainReinf, MaxCompressiveStrainConcBending, MaxCompressiveStrainConcAxial);
                            NeutralAxisLocations(CLPols, h, static_d, yMax_conc, yMin_conc, yMax_reinf, yMin_reinf, theta, r, MaxTensileStrainReinf, MaxCompressiveStrainConcBending, MaxCompressiveStrainConcAxial,
                                YieldStrainLowerReinforcement, true, out _N, out _My, out _Mz, out _e0, out _phi, out NconcReinf);
                        }
                        // The factor is re-evaluated for the new plane; the loop repeats until it
                        // settles.
                        phiFactor = calculate_PhiFactor(needed, _My, _Mz, CLPols, theta, _phi, _e0, Mu0, Mud, Nuo, Nuot, Nub);
                    }

                }
                else
                {
                    // Other codes solve the plane for N itself and then scale the moments by the
                    // factor of that plane, so the reduced axial force is not exactly N.
                    double needed = N;
                    __BrentRootFinder brt = new __BrentRootFinder();
                    double r;
                    brt.zbrent(diffN, 1, 6, out r, needed, CLPols, h, static_d, yMax_conc, yMin_conc, yMax_reinf, yMin_reinf, YieldStrainLowerReinforcement, theta, MaxTensileStrainReinf, MaxCompressiveStrainConcBending, MaxCompressiveStrainConcAxial);
                    NeutralAxisLocations(CLPols, h, static_d, yMax_conc, yMin_conc, yMax_reinf, yMin_reinf, theta, r, MaxTensileStrainReinf, MaxCompressiveStrainConcBending, MaxCompressiveStrainConcAxial,
                        YieldStrainLowerReinforcement, true, out _N, out _My, out _Mz, out _e0, out _phi, out NconcReinf);

                    phiFactor = calculate_PhiFactor(N, _My, _Mz, CLPols, theta, _phi, _e0, Mu0, Mud, Nuo, Nuot, Nub);
                }

                // Stored moments are reduced; the plane values phi and e0 are not.
                My[i - 1] = phiFactor * _My;
                Mz[i - 1] = phiFactor * _Mz;
                phi_factors[i - 1] = phiFactor;
                phis[i - 1] = _phi;
                e0s[i - 1] = _e0;
                thetas[i - 1] = theta;
            });

            for (int i = 1; i <= thetaIterations; i++)
            {
                interMN.My_values.Add(My[i - 1]);
                interMN.Mz_values.Add(Mz[i - 1]);
                interMN.phiFactors.Add(phi_factors[i - 1]);
                interMN.phis.Add(phis[i - 1]);
                interMN.e0s.Add(e0s[i - 1]);
                interMN.thetas.Add(thetas[i - 1]);
            }

            return interMN;
        }

        /// <summary>
        /// Smallest last positive strain of the real curve, taken over all reinforcement strips and
        /// stopping at the first padding or steep segment. Returns 0 when no curve has such a
        /// segment.
        /// </summary>
        double GetTensile_esu_fromAllReinf(List<CurviLinearPolygon> CLPols)
        {
            // Starts at MaxValue so the first bar sets it; the minimum over bars makes the weakest
            // bar the limit.
            double MaxTensileStrainReinf = double.MaxValue;
            bool exists = false;
            foreach (CurviLinearPolygon clp in CLPols)
            {
                Material mat = analysisModel.Materials[clp.MaterialIndex];
                if (mat.Type == Material.MaterialType.Reinforcement)
                {
                    // Any bar whose curve has no real segment ending above zero contributes 0,
                    // which then becomes the minimum.
                    double lastPositiveStrain = 0;
                    foreach (StressStrainSegment sss in mat.StressStrainCurve)
                    {
                        // For a curve whose real part starts below zero, the leading steep and
                        // padding segments end at negative strain and are passed by this test; the
                        // walk then stops at the first padding or steep segment on the positive
                        // side.
                        if (sss.eEnd > 0)
                        {
                            if (sss.dummyZeroStress)
                            {
                                break;
                            }
                            if (sss.dummyHardStiffness)
                            {
                                break;
                            }
                            lastPositiveStrain = sss.eEnd;
                            exists = true;
                        }
                    }
                    MaxTensileStrainReinf = Math.Min(MaxTensileStrainReinf, lastPositiveStrain);
                }
            }

            if (!exists)
            {
                return 0;
            }
            else
            {
                return MaxTensileStrainReinf;
            }
        }

        /// <summary>
        /// Forces for a given plane, dropping strips whose strain lies beyond the real curve. For
        /// reinforcement the strain at the bar centre is compared with the outermost real segment
        /// limit on its side. For other materials a strip on a steep end segment is dropped.
        /// Nconc_reinf counts only concrete and reinforcement. Moments are rotated back by -theta
        /// only when resultForcesInGlobalSystem is set.
        /// </summary>
        void findForces(List<CurviLinearPolygon> CLPols, double theta, double e0, double phi, bool resultForcesInGlobalSystem, out double N, out double My, out double Mz,
            out double Nconc_reinf)
        {
            FindYLocationsToBreak(CLPols, e0, phi, false);
            bool OutSideMaterialCurve;
            List<CurviLinearPolygon> ModifiedCLPols = BreakAtSpecifiedYLocations(CLPols, e0, phi, out OutSideMaterialCurve);

            StressResultants strresultants = new StressResultants();
            // The model's materials are shared because the loop is serial.
            strresultants.Materials = analysisModel.Materials;
            strresultants.phi = phi;
            strresultants.e0 = e0;
            N = 0;
            Nconc_reinf = 0;
            double Myc_cur = 0;
            double Mzc_cur = 0;
            foreach (CurviLinearPolygon CLPol in ModifiedCLPols)
            {
                Material mat = analysisModel.Materials[CLPol.MaterialIndex];
                double Nkn;
                if (mat.Type == Material.MaterialType.Reinforcement)
                {
                    // Bars are checked at their centre strain, taken from LeftSegment.ArcCenter.
                    double StrainAtYLocation = e0 + phi * CLPol.LeftSegment.ArcCenter.y;
                    // Rounding to 15 digits removes noise at boundaries such as zero strain before
                    // the comparisons below.
                    StrainAtYLocation = Math.Round(StrainAtYLocation, 15);
                    mat.FindStressAtStrain(StrainAtYLocation);
                    if (StrainAtYLocation < 0)
                    {
                        //Find the boundary segment below 0; strains beyond it are skipped.
                        double eBoundary = 0;
                        // The first real segment with a negative start is the lowest real one,
                        // because padding and steep segments come first in the ordered curve.
                        foreach (StressStrainSegment sss in mat.StressStrainCurve)
                        {
                            if (sss.eStart < 0)
                            {
                                if (!sss.dummyZeroStress && !sss.dummyHardStiffness)
                                {
                                    eBoundary = sss.eStart;
                                    break;
                                }
                            }
                        }
                        if (StrainAtYLocation < eBoundary)
                        {
                            continue;
                        }
                    }
                    else
                    {
                        //Find the last real segment above 0; strains beyond it are skipped.
                        double eBoundary = 0;
                        // Walks up the curve keeping the last real segment end above zero, and
                        // stops at the first padding or steep segment.
                        foreach (StressStrainSegment sss in mat.StressStrainCurve)
                        {
                            if (sss.eEnd > 0)
                            {
                                if (sss.dummyZeroStress)
                                {
                                    break;
                                }
                                if (sss.dummyHardStiffness)
                                {
                                    break;
                                }
                                eBoundary = sss.eEnd;
                            }
                        }
                        if (StrainAtYLocation > eBoundary)
                        {
                            continue;
                        }
                    }
                }
                else
                {
                    // Non-bar pieces are dropped only when they sit on a steep end segment, found
                    // by the MaterialSegmentIndex that BreakAtSpecifiedYLocations assigned.
                    if (mat.StressStrainCurve[CLPol.MaterialSegmentIndex].dummyHardStiffness)
                    {
                        continue;
                    }
                }

                strresultants.Get_b_values(CLPol);
                strresultants.Integrations(CLPol, false);
                Nkn = strresultants.Nx_j(CLPol);
                N = N + Nkn;
                // Other material types add to N but not to Nconc_reinf, which the compression cap
                // search compares.
                if (mat.Type == Material.MaterialType.Concrete || mat.Type == Material.MaterialType.Reinforcement)
                {
                    Nconc_reinf = Nconc_reinf + Nkn;
                }

                Myc_cur = Myc_cur + strresultants.My_j(CLPol);
                Mzc_cur = Mzc_cur + (-strresultants.Mz_j(CLPol));
            }
            if (resultForcesInGlobalSystem)
            {
                Tools.TransformMoments(-theta, Myc_cur, Mzc_cur, out My, out Mz);
            }
            else
            {
                My = Myc_cur;
                Mz = Mzc_cur;
            }
        }

        /// <summary>
        /// Maps r in [1, 6] to a strain plane (e0, phi) in the rotated frame, then integrates
        /// forces. Outside [1, 6] every output stays zero.
        /// </summary>
        void NeutralAxisLocations(List<CurviLinearPolygon> CLPols, double h, double d, double yMaxConc, double yMinConc, double yMaxReinf, double yMinReinf, double theta, double r, double MaxTensileStrainReinf,
            double MaxCompressiveStrainConcBending, double MaxCompressiveStrainConcAxial, double YieldStrainLowerReinforcement, bool resultForcesInGlobalSystem, out double N, out double My, out double Mz, out double e0, out double _phi, out double NconcReinf)
        {
            //Given theta and r, two of three unkowns to define the neutral axis are found
            e0 = 0;
            // All outputs start at zero, so an r outside [1, 6] leaves them there.
            _phi = 0;
            N = 0;
            My = 0;
            Mz = 0;
            NconcReinf = 0;

            // [1,2): the lowest reinforcement is held at MaxTensileStrainReinf. Curvature grows
            // linearly from 0 to the curvature that gives zero strain at the top concrete fibre.
            if (r >= 1 && r < 2)// Vertical deformation of reinforcement
            {
                double strainValueAtYMinReinfCurveBoundary = MaxTensileStrainReinf;
                double e0AtYMinReinf;
                // Plane from the lowest bar at its tensile limit to zero strain at the top
                // concrete fibre, which gives region 1's end curvature.
                getNeutralAxis(yMinReinf, strainValueAtYMinReinfCurveBoundary, yMaxConc, 0, out e0AtYMinReinf, out double phiAtYMinReinf); //Rotation of original section
                // Example: yMinReinf -0.2, limit 0.01 and yMaxConc 0.25 give a full curvature of
                // -0.01/0.45 = -0.0222; r 1.5 gives -0.0111 and e0 = 0.01 - 0.0111 * 0.2 =
                // 0.00778.
                _phi = phiAtYMinReinf * (r - 1);
                // e0 is chosen so the lowest bar stays at the tensile limit.
                e0 = strainValueAtYMinReinfCurveBoundary - _phi * yMinReinf;
                findForces(CLPols, theta, e0, _phi, resultForcesInGlobalSystem, out N, out My, out Mz, out NconcReinf);
            }
            else if (r >= 2 && r < 3)// Deformation of concrete but not compression fiber
            {
                // [2,3): the lowest reinforcement stays at its tensile limit. The top concrete
                // strain moves linearly from 0 to MaxCompressiveStrainConcBending.
                double strainValueAtYMinReinfCurveBoundary = MaxTensileStrainReinf;
                getNeutralAxis(yMinReinf, strainValueAtYMinReinfCurveBoundary, yMaxConc, 0, out double e0YmaxConcZero, out double phiAtYMinReinfMaxConc0); //Rotation of original section
                getNeutralAxis(yMinReinf, strainValueAtYMinReinfCurveBoundary, yMaxConc, MaxCompressiveStrainConcBending, out double e0YmaxConcEC, out double phiAtYMinReinfMaxConcEC); //Rotation of original section
                // At r = 2 this equals region 1's end value, so the sweep is continuous across the
                // boundary.
                _phi = phiAtYMinReinfMaxConc0 + (phiAtYMinReinfMaxConcEC - phiAtYMinReinfMaxConc0) * (r - 2);
                e0 = strainValueAtYMinReinfCurveBoundary - _phi * yMinReinf;
                findForces(CLPols, theta, e0, _phi, resultForcesInGlobalSystem, out N, out My, out Mz, out NconcReinf);
            }
            else if (r >= 3 && r < 4)// + Vertical deformation of reinforcement
            {
                // [3,4): the top concrete fibre stays at MaxCompressiveStrainConcBending.
                // Curvature moves until the lowest reinforcement reaches
                // YieldStrainLowerReinforcement.
                double strainValueAtYMinReinfCurveBoundary = MaxTensileStrainReinf;
                getNeutralAxis(yMinReinf, strainValueAtYMinReinfCurveBoundary, yMaxConc, MaxCompressiveStrainConcBending, out double e0YmaxConcEC, out double phiAtYMinReinfMaxConcEC); //Rotation of original section
                getNeutralAxis(yMaxConc, MaxCompressiveStrainConcBending, yMinReinf, YieldStrainLowerReinforcement, out double e0YmaxConcYs, out double phiAtYMaxConcMinReinfYs); //Rotation of original section
                _phi = phiAtYMinReinfMaxConcEC + (phiAtYMaxConcMinReinfYs - phiAtYMinReinfMaxConcEC) * (r - 3);
                // From region 3 on, e0 is anchored at the top fibre instead of the lowest bar.
                e0 = MaxCompressiveStrainConcBending - _phi * yMaxConc;
                findForces(CLPols, theta, e0, _phi, resultForcesInGlobalSystem, out N, out My, out Mz, out NconcReinf);
            }
            else if (r >= 4 && r < 5)// Rotation of heighest concrete fiber without horizontal displacement
            {
                // [4,5): the top fibre stays fixed. Curvature moves until the bottom concrete
                // fibre reaches zero strain.
                getNeutralAxis(yMaxConc, MaxCompressiveStrainConcBending, yMinReinf, YieldStrainLowerReinforcement, out double e0YmaxConcYs, out double phiAtYMaxConcMinReinfYs); //Rotation of original section
                getNeutralAxis(yMaxConc, MaxCompressiveStrainConcBending, yMinConc, 0, out double e0YmaxConcYr, out double phiAtYMaxConcMinConcYr); //Rotation of original section
                // Starts where region 3 ends and reaches zero strain at the bottom concrete fibre
                // at r = 5.
                _phi = phiAtYMaxConcMinReinfYs + (phiAtYMaxConcMinConcYr - phiAtYMaxConcMinReinfYs) * (r - 4);
                e0 = MaxCompressiveStrainConcBending - _phi * yMaxConc;
                findForces(CLPols, theta, e0, _phi, resultForcesInGlobalSystem, out N, out My, out Mz, out NconcReinf);
            }
            else if (r >= 5 && r <= 6)// Rotation of original section
            {
                // [5,6]: curvature falls linearly to zero at r = 6. The plane rotates about a
                // depth h_corr below the top fibre, where strain stays at
                // MaxCompressiveStrainConcAxial, so r = 6 is uniform axial strain. Example: h =
                // 0.5 with bending and axial limits -0.0035 and -0.002 gives h_corr = 0.5 * 0.0015
                // / 0.0035 = 0.214.
                getNeutralAxis(yMaxConc, MaxCompressiveStrainConcBending, yMinConc, 0, out double e0YmaxConcYr, out double phiAtYMaxConcMinConcYr); //Rotation of original section
                double h_corr = h * (MaxCompressiveStrainConcBending - MaxCompressiveStrainConcAxial) / MaxCompressiveStrainConcBending;
                // At r = 5 this e0 equals the region 4 end value: phi is ecu/h, so phi * h_corr
                // equals ecu minus the axial limit, and e0 becomes ecu - phi * yMaxConc.
                _phi = phiAtYMaxConcMinConcYr * (1 - (r - 5));
                // At r = 6 phi is 0 and e0 equals MaxCompressiveStrainConcAxial, a uniform
                // compressive strain.
                e0 = MaxCompressiveStrainConcAxial - _phi * (yMaxConc - h_corr);
                findForces(CLPols, theta, e0, _phi, resultForcesInGlobalSystem, out N, out My, out Mz, out NconcReinf);
            }

        }

        /// <summary>
        /// Residual for Brent's search over r: the target axial force minus the force at r.
        /// </summary>
        double diffN(double r, double N_toFind_r, List<CurviLinearPolygon> CLPols, double h, double d, double yMaxConc, double yMinConc, double yMaxReinf, double yMinReinf, double YieldStrainLowerReinforcement, double theta, double MaxTensileStrainReinf, double MaxCompressiveStrainConcBending, double MaxCompressiveStrainConcAxial)
        {
            double _N, _My, _Mz, _e0, _phi, NconcReinf;
            NeutralAxisLocations(CLPols, h, d, yMaxConc, yMinConc, yMaxReinf, yMinReinf, theta, r, MaxTensileStrainReinf, MaxCompressiveStrainConcBending, MaxCompressiveStrainConcAxial, YieldStrainLowerReinforcement, true, out _N, out _My, out _Mz, out _e0, out _phi, out NconcReinf);
            // Positive when the target exceeds the section force at this r.
            return N_toFind_r - _N;
        }

        double diffN_concReinf(double r, double NConcReinf_toFind_r, List<CurviLinearPolygon> CLPols, double h, double d, double yMaxConc, double yMinConc, double yMaxReinf, double yMinReinf, double YieldStrainLowerReinforcement, double theta, double MaxTensileStrainReinf, double MaxCompressiveStrainConcBending, double MaxCompressiveStrainConcAxial)
        {
            double _N, _My, _Mz, _e0, _phi, NconcReinf;
            NeutralAxisLocations(CLPols, h, d, yMaxConc, yMinConc, yMaxReinf, yMinReinf, theta, r, MaxTensileStrainReinf, MaxCompressiveStrainConcBending, MaxCompressiveStrainConcAxial, YieldStrainLowerReinforcement, true, out _N, out _My, out _Mz, out _e0, out _phi, out NconcReinf);
            // Residual on the concrete-plus-bar force alone, used for the compression cap and for
            // the zero-force point of the sweep.
            return NConcReinf_toFind_r - NconcReinf;
        }

        /// <summary>
        /// Plane through two (z, strain) points. Example: (0, 0.01) and (0.5, -0.0035) give phi =
        /// -0.027 and e0 = 0.01.
        /// </summary>
        void getNeutralAxis(double z1, double e1, double z2, double e2, out double e0, out double phi)
        {
            // Slope between the two points, with e0 the strain the plane gives at z = 0.
            phi = (e2 - e1) / (z2 - z1);
            e0 = e1 - phi * z1;
        }

        /// <summary>
        /// If any polygon uses a confined concrete, every strain limit takes its confined factor.
        /// The axial limit is ec1 for the Sargin curve and ec2 otherwise.
        /// </summary>
        void getConcreteStrainValues(out double MaxCompressiveStrainConcBending, out double MaxCompressiveStrainConcAxial)
        {
            bool IsConfined = false;
            foreach (Polygon pol in analysisModel.Polygons)
            {
                // A polygon whose material index is -1 is skipped.
                if (pol.MaterialIndexProperty > -1)
                {
                    Material mat = analysisModel.Materials[pol.MaterialIndexProperty];
                    if (mat.Type == Material.MaterialType.Concrete)
                    {
                        if (mat.confined)
                        {
                            IsConfined = true;
                        }
                    }
                }

            }

            if (IsConfined)
            {
                // Confinement scales the ultimate strain by its own factor; the axial limits below
                // use their matching factors.
                MaxCompressiveStrainConcBending = analysisModel.AnalysisParams.AnalysisParams_ConcreteData.ecu_confinedFactor * (analysisModel.AnalysisParams.AnalysisParams_ConcreteData.ecu);
                if (analysisModel.AnalysisParams.AnalysisParams_ConcreteData.CurveType_Compression == AnalysisParameters_ConcreteData.ConcreteCurve_CompressionPart.Type7_Eurocode2SLS)
                {
                    MaxCompressiveStrainConcAxial = analysisModel.AnalysisParams.AnalysisParams_ConcreteData.ec1_confinedFactor * (analysisModel.AnalysisParams.AnalysisParams_ConcreteData.ec1);
                }
                else
                {
                    MaxCompressiveStrainConcAxial = analysisModel.AnalysisParams.AnalysisParams_ConcreteData.ec2_confinedFactor * (analysisModel.AnalysisParams.AnalysisParams_ConcreteData.ec2);
                }
            }
            else
            {
                MaxCompressiveStrainConcBending = (analysisModel.AnalysisParams.AnalysisParams_ConcreteData.ecu);
                if (analysisModel.AnalysisParams.AnalysisParams_ConcreteData.CurveType_Compression == AnalysisParameters_ConcreteData.ConcreteCurve_CompressionPart.Type7_Eurocode2SLS)
                {
                    MaxCompressiveStrainConcAxial = (analysisModel.AnalysisParams.AnalysisParams_ConcreteData.ec1);
                }
                else
                {
                    MaxCompressiveStrainConcAxial = (analysisModel.AnalysisParams.AnalysisParams_ConcreteData.ec2);
                }
            }
        }

        /// <summary>
        /// Code-specific cap on pure compression, returned negative because compression is negative
        /// here. Example, tied section: 0.8 * (0.85 * sum(coef*Ac*fc) + sum(As*fyd)). A code not
        /// listed returns 0, which disables the cap in the r sweep.
        /// </summary>
        double calculate_MaxCompressiveAxialForce_cariedByConcAndReinf()
        {
            // Areas are measured on a clone, which CalculateAreasPerMaterial gives to a Solver of
            // its own.
            AnalysisModel anMCopy = (AnalysisModel)(analysisModel.Clone());
            // One area per material, in the same order as Materials, so counter indexes both.
            List<double> Areas = CalculateAreasPerMaterial(anMCopy);
            double Concrete_max_compressive_force = 0;
            double Reinf_compressive_force = 0;
            // Stays 1 for codes without a concrete coefficient rule.
            double concCoef = 1;
            int counter = 0;

            foreach (Material mat in analysisModel.Materials)
            {
                if (mat.Type == Material.MaterialType.Concrete)
                {
                    if (analysisModel.RCRegulation.Regulation == ReinforcedConcreteCode.CSA_A233_19)
                    {
                        // The coefficient uses fc divided by 1000, and it carries over to later
                        // concrete materials unless recomputed. Example: fc = 40000 gives 0.85 -
                        // 0.06 = 0.79.
                        concCoef = Math.Max(0.67, 0.85 - 0.0015 * mat.fc / 1000);
                    }
                    else if (analysisModel.RCRegulation.Regulation == ReinforcedConcreteCode.NZS_3101_2006)
                    {
                        // Clamped to [0.75, 0.85]. Example: fc = 60000 gives 0.85 - 0.004 * 5 =
                        // 0.83.
                        concCoef = 0.85 - 0.004 * (mat.fc / 1000 - 55);
                        if (concCoef > 0.85)
                        {
                            concCoef = 0.85;
                        }
                        if (concCoef < 0.75)
                        {
                            concCoef = 0.75;
                        }
                    }
                    // Concrete force is coefficient times area times fc, summed over concrete
                    // materials.
                    Concrete_max_compressive_force = Concrete_max_compressive_force + concCoef * Areas[counter] * mat.fc;
                }
                else if (mat.Type == Material.MaterialType.Reinforcement)
                {
                    // Bar force is area times design yield strength.
                    Reinf_compressive_force = Reinf_compressive_force + Areas[counter] * mat.fyd;
                }
                counter++;
            }
            // Stays 0 for codes without a branch here, which turns the cap off.
            double Pn_max = 0;
            if (analysisModel.RCRegulation.Regulation == ReinforcedConcreteCode.AASHTO_LRFD_2017)
            {

                double nonSpiralCoef;
                if (((RCC_AASHTO_LRFD_2017)analysisModel.RCRegulation).StirrupType == RCC_AASHTO_LRFD_2017.Stirrup_Type.Spirally)
                {
                    nonSpiralCoef = 0.85;
                }
                else
                {
                    nonSpiralCoef = 0.8;
                }
                // Tied sections use 0.8 and spirally reinforced ones 0.85.
                Pn_max = nonSpiralCoef * (0.85 * Concrete_max_compressive_force + Reinf_compressive_force);
            }
            else if (analysisModel.RCRegulation.Regulation == ReinforcedConcreteCode.UBC97)
            {
                double nonSpiralCoef;
                if (((RCC_UBC97)analysisModel.RCRegulation).StirrupType == RCC_UBC97.Stirrup_Type.Spirally)
                {
                    nonSpiralCoef = 0.85;
                }
                else
                {
                    nonSpiralCoef = 0.8;
                }
                Pn_max = nonSpiralCoef * (0.85 * Concrete_max_compressive_force + Reinf_compressive_force);
            }
            else if (analysisModel.RCRegulation.Regulation == ReinforcedConcreteCode.AS_3600_18)
            {
                double fc_max = double.MaxValue;
                foreach (Material mat in analysisModel.Materials)
                {
                    if (mat.Type == Material.MaterialType.Concrete)
                    {
                        // The smallest strength among the concrete materials sets kes. Example:
                        // fc/1000 = 50 gives 1 - 0.15 = 0.85, inside the clamp range [0.72, 0.85].
                        fc_max = Math.Min(mat.fc/1000, fc_max);
                    }
                }

                double kes_max = 1 - 0.003 * fc_max;
                if (kes_max > 0.85)
                {
                    kes_max = 0.85;
                }
                if (kes_max < 0.72)
                {
                    kes_max = 0.72;
                }

                // Example: kes 0.85 gives 0.75 * (0.85 * concrete force + bar force).
                Pn_max = 0.75 * (kes_max * Concrete_max_compressive_force + Reinf_compressive_force);
            }
            else if (analysisModel.RCRegulation.Regulation == ReinforcedConcreteCode.IS_456_2000)
            {
                double nonSpiralCoef;
                if (((RCC_IS_456_2000)analysisModel.RCRegulation).StirrupType == RCC_IS_456_2000.Stirrup_Type.Spirally)
                {
                    nonSpiralCoef = 1.05;
                    // Spiral sections get 1.05 times the tied value of 0.4 * concrete + 0.67 * bar
                    // force.
                    Pn_max = nonSpiralCoef * (0.4 * Concrete_max_compressive_force + 0.67 * Reinf_compressive_force);
                }
                else
                {
                    Pn_max = (0.4 * Concrete_max_compressive_force + 0.67 * Reinf_compressive_force);
                }
            }
            else if (analysisModel.RCRegulation.Regulation == ReinforcedConcreteCode.ACI_318_19)
            {
                double nonSpiralCoef;
                if (((RCC_ACI_318_05)analysisModel.RCRegulation).StirrupType == RCC_ACI_318_05.Stirrup_Type.Spirally)
                {
                    nonSpiralCoef = 0.85;
                }
                else
                {
                    nonSpiralCoef = 0.8;
                }
                Pn_max = nonSpiralCoef * (0.85 * Concrete_max_compressive_force + Reinf_compressive_force);
            }
            else if (analysisModel.RCRegulation.Regulation == ReinforcedConcreteCode.CSA_A233_19)
            {
                double phi_c = ((ANP_CSA_A233_19)analysisModel.AnalysisParams).phi_c;
                double phi_s = ((ANP_CSA_A233_19)analysisModel.AnalysisParams).phi_s;
                double nonSpiralCoef;
                if (((RCC_CSA_A233_19)analysisModel.RCRegulation).StirrupType == RCC_CSA_A233_19.Stirrup_Type.Spirally)
                {
                    nonSpiralCoef = 0.85;
                }
                else
                {
                    nonSpiralCoef = 0.8;
                }
                Pn_max = nonSpiralCoef * (phi_c * Concrete_max_compressive_force + phi_s * Reinf_compressive_force);
            }
            else if (analysisModel.RCRegulation.Regulation == ReinforcedConcreteCode.NZS_3101_2006)
            {
                if (((RCC_NZS_3101_06)analysisModel.RCRegulation).DuctilityClass == RCC_NZS_3101_06.Ductility_Class.DuctileLimited)
                {
                    // Limited-ductile sections use 0.7, others 0.85, on the plain sum of concrete
                    // and bar forces.
                    Pn_max = 0.7 * (Concrete_max_compressive_force + Reinf_compressive_force);
                }
                else
                {
                    Pn_max = 0.85 * (Concrete_max_compressive_force + Reinf_compressive_force);
                }
            }

            // Negated so the cap has the compressive sign used everywhere else.
            return -Pn_max;
        }

        public InteractionResults Interaction_general(LoadCaseInteraction lCase)
        {
            InteractionResults res = new InteractionResults(lCase.Name);
            res.Type = lCase.Type;
            if (lCase.Type == LoadCaseInteraction.InteractionType.NMy || lCase.Type == LoadCaseInteraction.InteractionType.NMz)
            {
                if (lCase.Variation == LoadCaseInteraction.ValueToVary.NoVariation)
                {
                    //Calculate
                    res.valuesPMM = new List<SingleInteractionCurvePMM>();

                    List<Point_phi> points = new List<Point_phi>();

                    // General surface from ultimate moments at set axial forces, without code
                    // reduction factors.
                    List<SingleInteractionCurvePMM.InteractionMN> interMNs = Full3DInteraction_general();

                    foreach (SingleInteractionCurvePMM.InteractionMN interMN in interMNs)
                    {
                        for (int i = 1; i <= interMN.N_values.Count; i++)
                        {
                            if (lCase.Type == LoadCaseInteraction.InteractionType.NMy)
                            {
                                // No factor is passed, so these points carry no reduction factor.
                                points.Add(new Point_phi(interMN.My_values[i - 1], interMN.N_values[i - 1]));
                            }
                            else
                            {
                                points.Add(new Point_phi(interMN.Mz_values[i - 1], interMN.N_values[i - 1]));
                            }

                        }
                    }
                    ConvexHull cHull = new ConvexHull();
                    List<Point_phi> boundaryPointsOfConvex = cHull.ConvexHullPoints(points);

                    SingleInteractionCurvePMM newInteractionCurve;

                    newInteractionCurve = new SingleInteractionCurvePMM();
                    newInteractionCurve.InteractionSurface = new SingleInteractionCurvePMM.InteractionMN();
                    foreach (Point_phi pphi in boundaryPointsOfConvex)
                    {
                        if (lCase.Type == LoadCaseInteraction.InteractionType.NMy)
                        {
                            newInteractionCurve.InteractionSurface.My_values.Add(pphi.x);
                        }
                        else
                        {
                            newInteractionCurve.InteractionSurface.Mz_values.Add(pphi.x);
                        }
                        newInteractionCurve.InteractionSurface.N_values.Add(pphi.y);
                    }
                    newInteractionCurve.Nmax = interMNs[0].N_values[0];
                    newInteractionCurve.Nmin = interMNs[0].N_values[interMNs[0].N_values.Count - 1];

                    res.valuesPMM.Add(newInteractionCurve);
                }
                else if (lCase.Variation == LoadCaseInteraction.ValueToVary.ReinforcementRatio)
                {
                    // Unlike the code-based variant, the polygons are not normalised first; delta
                    // scales the bars of the model's own polygon copy.
                    AnalysisModel anMCopy = (AnalysisModel)(analysisModel.Clone());
                    List<Polygon> polygonsBeforeRatios = analysisModel.Polygons;
                    double As_constant, As_variable;
                    FindReinfArea(anMCopy, out As_constant, out As_variable);
                    double As_concrete = FindConcreteArea(anMCopy);
                    double delta = 0;
                    res.valuesPMM = new List<SingleInteractionCurvePMM>();
                    foreach (double desiredRatio in lCase.ReinforcementRatioValues)
                    {
                        delta = 0;
                        double num = (desiredRatio * As_concrete - As_constant) / As_variable;
                        if (num > 0)
                        {
                            delta = Math.Sqrt(num);
                        }
                        // Replaces the live polygons through the field for this ratio; restored
                        // after the loop.
                        _analysisModel.Polygons = FindPolygonsAfterReinfScale(delta, anMCopy.Polygons);

                        List<Point_phi> points = new List<Point_phi>();
                        List<SingleInteractionCurvePMM.InteractionMN> interMNs = Full3DInteraction_general();

                        foreach (SingleInteractionCurvePMM.InteractionMN interMN in interMNs)
                        {
                            for (int i = 1; i <= interMN.N_values.Count; i++)
                            {
                                if (lCase.Type == LoadCaseInteraction.InteractionType.NMy)
                                {
                                    points.Add(new Point_phi(interMN.My_values[i - 1], interMN.N_values[i - 1]));
                                }
                                else
                                {
                                    points.Add(new Point_phi(interMN.Mz_values[i - 1], interMN.N_values[i - 1]));
                                }

                            }
                        }
                        ConvexHull cHull = new ConvexHull();
                        List<Point_phi> boundaryPointsOfConvex = cHull.ConvexHullPoints(points);

                        SingleInteractionCurvePMM newInteractionCurve;

                        {
                            newInteractionCurve = new SingleInteractionCurvePMM();
                            newInteractionCurve.InteractionSurface = new SingleInteractionCurvePMM.InteractionMN();
                            foreach (Point_phi pphi in boundaryPointsOfConvex)
                            {
                                if (lCase.Type == LoadCaseInteraction.InteractionType.NMy)
                                {
                                    newInteractionCurve.InteractionSurface.My_values.Add(pphi.x);
                                }
                                else
                                {
                                    newInteractionCurve.InteractionSurface.Mz_values.Add(pphi.x);
                                }
                                newInteractionCurve.InteractionSurface.N_values.Add(pphi.y);
                            }
                            newInteractionCurve.Nmax = interMNs[0].N_values[0];
                            newInteractionCurve.Nmin = interMNs[0].N_values[interMNs[0].N_values.Count - 1];

                            if (num > 0)
                            {
                                newInteractionCurve.value = desiredRatio;
                            }
                            else
                            {
                                newInteractionCurve.value = Math.Round(As_constant / As_concrete, 4);
                            }

                            res.valuesPMM.Add(newInteractionCurve);
                        }
                    }
                    _analysisModel.Polygons = polygonsBeforeRatios;
                }
            }
            else if (lCase.Type == LoadCaseInteraction.InteractionType.MyMz)
            {
                if (lCase.Variation == LoadCaseInteraction.ValueToVary.NoVariation)
                {
                    res.valuesMM = new List<SingleInteractionCurveMM>();

                    SingleInteractionCurveMM.InteractionMM values;
                    // Zero axial force, positive curvature branch, one point per angle.
                    values = Interaction_general_MM(0);
                    SingleInteractionCurveMM newSingleInteractionCurve = new SingleInteractionCurveMM();
                    newSingleInteractionCurve.InteractionList = values;

                    res.valuesMM.Add(newSingleInteractionCurve);
                }
                else if (lCase.Variation == LoadCaseInteraction.ValueToVary.AxialForce)
                {
                    res.valuesMM = new List<SingleInteractionCurveMM>();
                    foreach (double N in lCase.AxialForceValues)
                    {
                        SingleInteractionCurveMM.InteractionMM values;
                        values = Interaction_general_MM(N);
                        SingleInteractionCurveMM newSingleInteractionCurve = new SingleInteractionCurveMM();
                        newSingleInteractionCurve.InteractionList = values;
                        newSingleInteractionCurve.value = N;

                        res.valuesMM.Add(newSingleInteractionCurve);
                    }
                }
                else if (lCase.Variation == LoadCaseInteraction.ValueToVary.ReinforcementRatio)
                {
                    AnalysisModel anMCopy = (AnalysisModel)(analysisModel.Clone());
                    List<Polygon> polygonsBeforeRatios = analysisModel.Polygons;
                    double As_constant, As_variable;
                    FindReinfArea(anMCopy, out As_constant, out As_variable);
                    double As_concrete = FindConcreteArea(anMCopy);
                    double delta = 0;
                    res.valuesMM = new List<SingleInteractionCurveMM>();
                    foreach (double desiredRatio in lCase.ReinforcementRatioValues)
                    {
                        delta = 0;
                        double num = (desiredRatio * As_concrete - As_constant) / As_variable;
                        if (num > 0)
                        {
                            delta = Math.Sqrt(num);
                        }
                        _analysisModel.Polygons = FindPolygonsAfterReinfScale(delta, anMCopy.Polygons);

                        SingleInteractionCurveMM.InteractionMM values;
                        values = Interaction_general_MM(0);
                        SingleInteractionCurveMM newSingleInteractionCurve = new SingleInteractionCurveMM();
                        newSingleInteractionCurve.InteractionList = values;

                        if (num > 0)
                        {
                            newSingleInteractionCurve.value = desiredRatio;
                        }
                        else
                        {
                            newSingleInteractionCurve.value = Math.Round(As_constant / As_concrete, 4);
                        }

                        res.valuesMM.Add(newSingleInteractionCurve);
                    }
                    _analysisModel.Polygons = polygonsBeforeRatios;
                }
            }

            return res;
        }

        List<SingleInteractionCurvePMM.InteractionMN> Full3DInteraction_general()
        {
            DateTime start = DateTime.Now;
            List<SingleInteractionCurvePMM.InteractionMN> res = new List<SingleInteractionCurvePMM.InteractionMN>();
            int thetaIterations = analysisModel.CalculationParams.Interaction_general_thetaIterations;
            List<CurviLinearPolygon>[] CLPolygonsList = new List<CurviLinearPolygon>[thetaIterations];
            for (int i = 1; i <= thetaIterations; i++)
            {
                double theta = i * 2 * Math.PI / (thetaIterations);
                CLPolygonsList[i - 1] = Preproccessing(true, theta);
            }

            double Nmin_My = 0, Nmin_Mz = 0, Nmax_My = 0, Nmax_Mz = 0;
            // Axial extremes come from the last angle's polygons, a full turn, and are shared by
            // every angle.
            double Nmax = FindMaxN(CLPolygonsList[thetaIterations - 1], 0, out Nmax_My, out Nmax_Mz);
            // min_strain and max_strain at this point come from the last angle's preprocessing;
            // they depend only on the material curves.
            double Nmin = FindMinN(CLPolygonsList[thetaIterations - 1], 0, out Nmin_My, out Nmin_Mz);

            SingleInteractionCurvePMM.InteractionMN[] interMN = new SingleInteractionCurvePMM.InteractionMN[thetaIterations];
            // Each angle writes only its own slot; the axial extremes are read-only here.
            Parallel.For(1, thetaIterations + 1, (i) =>
            {
                double theta = i * 2 * Math.PI / thetaIterations;
                interMN[i - 1] = Interaction_general_PMM(theta, CLPolygonsList[i - 1], Nmin, Nmin_My, Nmin_Mz, Nmax, Nmax_My, Nmax_Mz);
            });


            for (int i = 1; i <= thetaIterations; i++)
            {
                res.Add(interMN[i - 1]);
            }
            TimeSpan TS = (DateTime.Now - start);

            return res;
        }

        SingleInteractionCurvePMM.InteractionMN Interaction_general_PMM(double theta, List<CurviLinearPolygon> CLPols, double Nmin, double Nmin_My, double Nmin_Mz, double Nmax, double Nmax_My, double Nmax_Mz)
        {
            SingleInteractionCurvePMM.InteractionMN interMN = new SingleInteractionCurvePMM.InteractionMN();
            interMN.theta = theta;


            int steps_tension = analysisModel.CalculationParams.Interaction_general_iterations_tension;
            int steps_compression = analysisModel.CalculationParams.Interaction_general_iterations_compression;
            // Compression points run from Nmin toward zero in equal fractions of Nmin, then pure
            // bending, then tension up to Nmax.
            for (int i = 1; i <= steps_compression; i++)
            {
                if (i == 1)
                {
                    //Case of max compression
                    interMN.My_values.Add(Nmin_My);
                    interMN.Mz_values.Add(Nmin_Mz);
                    interMN.N_values.Add(Nmin);
                }
                else
                {
                    //From intermediate to pure bending
                    double N_val = (steps_compression - i + 1) * (Nmin / steps_compression);
                    UltimateStrengthAnalysis(true, CLPols, N_val, theta, out double Mycu, out double Mzcu, out double Mycu_neg, out double Mzcu_neg);
                    interMN.My_values.Add(Mycu);
                    interMN.Mz_values.Add(Mzcu);
                    interMN.N_values.Add(N_val);
                }
            }

            // Pure bending point, positive curvature only.
            UltimateStrengthAnalysis(true, CLPols, 0, theta, out double Mycu2, out double Mzcu2, out double Mycu_neg2, out double Mzcu_neg2);
            interMN.My_values.Add(Mycu2);
            interMN.Mz_values.Add(Mzcu2);
            interMN.N_values.Add(0);

            for (int i = 1; i <= steps_tension; i++)
            {
                if (i == steps_tension)
                {
                    //Case of max tension
                    interMN.My_values.Add(Nmax_My);
                    interMN.Mz_values.Add(Nmax_Mz);
                    interMN.N_values.Add(Nmax);
                }
                else
                {
                    //From intermediate to pure bending
                    double N_val = i * (Nmax / steps_tension);
                    UltimateStrengthAnalysis(true, CLPols, N_val, theta, out double Mycu, out double Mzcu, out double Mycu_neg, out double Mzcu_neg);
                    interMN.My_values.Add(Mycu);
                    interMN.Mz_values.Add(Mzcu);
                    interMN.N_values.Add(N_val);
                }
            }

            return interMN;
        }

        SingleInteractionCurveMM.InteractionMM Interaction_general_MM(double N)
        {
            SingleInteractionCurveMM.InteractionMM interMN = new SingleInteractionCurveMM.InteractionMM();
            int thetaIterations = analysisModel.CalculationParams.Interaction_general_thetaIterations;

            double[] My = new double[thetaIterations];
            double[] Mz = new double[thetaIterations];

            List<CurviLinearPolygon>[] CLPolygonsList = new List<CurviLinearPolygon>[thetaIterations];
            for (int i = 1; i <= thetaIterations; i++)
            {
                double theta = i * 2 * Math.PI / (thetaIterations);
                CLPolygonsList[i - 1] = Preproccessing(true, theta);
            }

            Parallel.For(1, thetaIterations + 1, (i) =>
            {
                double theta = i * 2 * Math.PI / thetaIterations;
                List<CurviLinearPolygon> CLPols = CLPolygonsList[i - 1];

                // Only the positive branch is used; the negative outputs are discarded.
                UltimateStrengthAnalysis(true, CLPols, N, theta, out double Mycu_final, out double Mzcu_final, out double AfterCorr_Mycu_neg, out double AfterCorr_Mzcu_neg);

                My[i - 1] = Mycu_final;
                Mz[i - 1] = Mzcu_final;
            });
            for (int i = 1; i <= thetaIterations; i++)
            {
                interMN.My_values.Add(My[i - 1]);
                interMN.Mz_values.Add(Mz[i - 1]);
            }

            return interMN;
        }
        /// <summary>
        /// Coarse bound on |phi| from the widest curve-limit curvatures at 0, 90 and 180 degrees.
        /// The caller adds 0.1 to it.
        /// </summary>
        double FindARoughEstimationOf_Absphi_limits(double NxcT, double phi)
        {
            bool OutSideMaterialCurve;
            double e0;
            bool bConverged1;
            // Preprocessing at angle 0 that discards the strain range it finds.
            List<CurviLinearPolygon> CLPolygons_0 = PreproccessingOfCrossSection(true, 0, out _, out _);

            // e0 for the given force and curvature at angle 0; the other angles reuse this e0 for
            // their cuts.
            e0 = Find_e0_Parallel(NxcT, phi, 0, out bConverged1, CLPolygons_0);
            FindYLocationsToBreak(CLPolygons_0, e0, phi, false);
            List<CurviLinearPolygon> ModifiedCLPols = BreakAtSpecifiedYLocations(CLPolygons_0, e0, phi, out OutSideMaterialCurve);
            // Hands over the already-cut pieces; the limit search cuts them again for each trial.
            FindMaxMinPhi_wholeSScurve_ecxept_hard_segments(false, NxcT, 0, ModifiedCLPols, 0.05, out double a2, out double a3);

            List<CurviLinearPolygon> CLPolygons_1 = PreproccessingOfCrossSection(true, Math.PI / 2, out _, out _); //90 Degress rotation
            FindYLocationsToBreak(CLPolygons_1, e0, phi, false);
            List<CurviLinearPolygon> ModifiedCLPols_1 = BreakAtSpecifiedYLocations(CLPolygons_1, e0, phi, out OutSideMaterialCurve);
            FindMaxMinPhi_wholeSScurve_ecxept_hard_segments(false, NxcT, Math.PI / 2, ModifiedCLPols_1, 0.05, out double a2_1, out double a3_1);

            List<CurviLinearPolygon> CLPolygons_2 = PreproccessingOfCrossSection(true, Math.PI, out _, out _); //180 Degress rotation
            FindYLocationsToBreak(CLPolygons_2, e0, phi, false);
            List<CurviLinearPolygon> ModifiedCLPols_2 = BreakAtSpecifiedYLocations(CLPolygons_2, e0, phi, out OutSideMaterialCurve);
            FindMaxMinPhi_wholeSScurve_ecxept_hard_segments(false, NxcT, Math.PI, ModifiedCLPols_2, 0.05, out double a2_2, out double a3_2);

            List<CurviLinearPolygon> CLPolygons_3 = PreproccessingOfCrossSection(true, Math.PI, out _, out _);
            FindYLocationsToBreak(CLPolygons_3, e0, phi, false);
            List<CurviLinearPolygon> ModifiedCLPols_3 = BreakAtSpecifiedYLocations(CLPolygons_3, e0, phi, out OutSideMaterialCurve);
            FindMaxMinPhi_wholeSScurve_ecxept_hard_segments(false, NxcT, Math.PI, ModifiedCLPols_3, 0.05, out double a2_3, out double a3_3);

            // Combines the magnitudes of the negative limits with the raw positive limits over all
            // angles searched.
            return Math.Max(
                Math.Max(
                    Math.Max(Math.Abs(a3), Math.Abs(a3_1)), Math.Max(a2, a2_1))
                ,
                Math.Max(
                    Math.Max(Math.Abs(a3_2), Math.Abs(a3_3)), Math.Max(a2_2, a2_3))
                );
        }
        /// <summary>
        /// Solves for the strain plane carrying N, My and Mz. First e0 is found for zero curvature,
        /// then the angle theta is searched so that the curvature matching the remaining moment
        /// magnitude also matches its direction. Stresses per material, resultants, adequacy and
        /// single-bar forces follow from the final plane.
        /// </summary>
        public DeformedResults DeformedConfiguration(LoadCaseNMM lCase)
        {
            DeformedResults res = new DeformedResults(lCase.Name);
            // Stays true unless one of the checks below clears it.
            res.adequate = true;
            double NxcT = lCase.N;
            double Mzc = lCase.Mz;
            double Myc = lCase._My;

            Integrator.counter = 0;
            Stopwatch Sw = Stopwatch.StartNew();
            double theta_ref = 0;

            res.NeutralAxisInfo.e0 = 0;
            res.NeutralAxisInfo.theta = 0;
            res.NeutralAxisInfo.phi = 0;

            double phi_ref = 0;
            // Stores the strain range in min_strain and max_strain, which every later e0 search in
            // this method reads.
            CLPolygons = PreproccessingOfCrossSection(true, theta_ref, out min_strain, out max_strain);

            // e0 at zero curvature carrying the axial force alone; its moments are subtracted from
            // the targets below.
            double e0_0 = Find_e0_Parallel(NxcT, phi_ref, theta_ref, out bool _bConverged, CLPolygons);
            res.NeutralAxisInfo.e0 = e0_0;
            if (!_bConverged)
            {
                res.adequate = false;
                res.CouldNotFindEquilibrium = true;
            }

            FindYLocationsToBreak(CLPolygons, e0_0, phi_ref, false);
            bool OutSideMaterialCurve;
            List<CurviLinearPolygon> ModifiedCLPols = BreakAtSpecifiedYLocations(CLPolygons, e0_0, phi_ref, out OutSideMaterialCurve);

            // Rough curvature bound, stored in a field for s(). It preprocesses other angles and
            // so overwrites clPcr and the section bounds.
            AbsmaxPhi_estimation = FindARoughEstimationOf_Absphi_limits(NxcT, phi_ref);
            AbsmaxPhi_estimation = AbsmaxPhi_estimation + 0.1;





            double Myc_cur = 0;
            double Mzc_cur = 0;

            double _e0 = e0_0;
            double[] _SumNj = new double[ModifiedCLPols.Count];
            double[] _SumMyj = new double[ModifiedCLPols.Count];
            double[] _SumMzj = new double[ModifiedCLPols.Count];

            List<Material>[] stripMaterials = new List<Material>[ModifiedCLPols.Count];
            double[] stripPhis = new double[ModifiedCLPols.Count];
            double[] stripE0s = new double[ModifiedCLPols.Count];
            // Same per-strip cloning as in MomentCurvatureCurve, here for the zero-curvature
            // plane.
            for (int i = 1; i <= ModifiedCLPols.Count; i++)
            {
                stripMaterials[i - 1] = new List<Material>();
                foreach (Material mat in analysisModel.Materials)
                {
                    stripMaterials[i - 1].Add(mat.Clone());
                }
                stripPhis[i - 1] = phi_ref;
                stripE0s[i - 1] = _e0;
            }

            Parallel.For(1, ModifiedCLPols.Count + 1, (i) =>
            {
                StressResultants strresultants = new StressResultants();
                strresultants.Materials = stripMaterials[i - 1];
                strresultants.phi = stripPhis[i - 1];
                strresultants.e0 = stripE0s[i - 1];
                CurviLinearPolygon CLPol = ModifiedCLPols[i - 1];
                strresultants.Get_b_values(CLPol);
                strresultants.Integrations(CLPol, false);
                _SumNj[i - 1] = strresultants.Nx_j(CLPol);
                _SumMyj[i - 1] = strresultants.My_j(CLPol);
                _SumMzj[i - 1] = -(strresultants.Mz_j(CLPol));
            });
            // Moments the section already carries at zero curvature, as when the axial force acts
            // away from the zero-curvature resultant.
            Myc_cur = _SumMyj.Sum();
            Mzc_cur = _SumMzj.Sum();




            // Remaining moment once the zero-curvature state is subtracted. Its direction gives
            // the starting angle; zero remaining moment starts at pi/4.
            double Myc_ = Myc - Myc_cur;
            double Mzc_ = Mzc - Mzc_cur;
            double theta_ = 0;

            // Example: remaining moments (-10, -10) give pi + atan(1) = 5*pi/4, and (10, -10) give
            // 2*pi - pi/4 = 7*pi/4.
            if (Myc_ == 0 && Mzc_ == 0)
            {
                theta_ = Math.PI / 4;
            }
            else if (Myc_ == 0)
            {
                if (Mzc_ > 0)
                {
                    theta_ = Math.PI / 2;
                }
                else
                {
                    theta_ = -Math.PI / 2;
                }
            }
            else
            {
                if (Myc_ > 0 && Mzc_ >= 0)
                {
                    // Myc_ > 0 with Mzc_ = 0 lands here and gives angle 0.
                    theta_ = Math.Atan(Mzc_ / Myc_);
                }
                else if (Myc_ > 0 && Mzc_ <= 0)
                {
                    theta_ = (2 * Math.PI) + Math.Atan(Mzc_ / Myc_);
                }
                else if (Myc_ < 0 && Mzc_ > 0)
                {
                    theta_ = (Math.PI) + Math.Atan(Mzc_ / Myc_);
                }
                else
                {
                    theta_ = (Math.PI) + Math.Atan(Mzc_ / Myc_);
                }
            }

            // The angle search spans +/-3*pi around the start. s() reduces every angle modulo
            // 2*pi, so the interval covers several turns.
            double theta_min = theta_ - 3 * Math.PI;
            double theta_max = theta_ + 3 * Math.PI;

            bool exceed = false;
            // Fields for s(), which the minimiser calls with the angle alone.
            NxcT_ToFind_theta_cur = NxcT;
            T1_ToFind_theta_cur = Myc_;
            T2_ToFind_theta_cur = Mzc_;
            My0_ToFind_theta_cur = Myc_cur;
            Mz0_ToFind_theta_cur = Mzc_cur;

            // Tolerance is relative to the overall load size. A load magnitude of 0.001 or less is
            // treated as zero load and returns the zero plane directly.
            double s0_resultant = Math.Sqrt(Myc * Myc + Mzc * Mzc + NxcT * NxcT);
            // Example: relative error 0.001 with N 1000, My 300 and Mz 400 gives a load size of
            // 1118 and a tolerance of 1.118.
            tol_deformed = (analysisModel.CalculationParams.RelativeTargetError) * s0_resultant;

            if (s0_resultant <= 0.001)
            {
                res.NeutralAxisInfo.theta = 0;
                res.NeutralAxisInfo.phi = 0;
                res.NeutralAxisInfo.e0 = 0;
                exceed = true;
            }

            if (!exceed)
            {
                // This s() call also writes phi_ToFind_theta_cur and e0_ToFind_theta_cur, which
                // are read right after.
                if (Math.Abs(s(theta_)) <= tol_deformed)
                {
                    exceed = true;
                    res.NeutralAxisInfo.theta = theta_;
                    res.NeutralAxisInfo.phi = phi_ToFind_theta_cur;
                    res.NeutralAxisInfo.e0 = e0_ToFind_theta_cur;
                }
            }

            if (!exceed)
            {
                double min_theta = theta_min;
                double max_theta = theta_max;
                BrentGlobalMinimizer minimizer = new BrentGlobalMinimizer();
                double theta_mz;
                // Searches the +/-3*pi interval with angle tolerance 1e-5 and target tol_deformed
                // / 2; minDiff is the remaining moment error.
                double minDiff = minimizer.MinimizeToZero(min_theta, max_theta, 0.00001, s, tol_deformed / 2, out theta_mz);

                // C# % keeps the sign of the dividend, so a negative angle stays negative here.
                res.NeutralAxisInfo.theta = theta_mz % (2 * Math.PI);
                // A 20% margin over the tolerance is allowed before equilibrium is reported as not
                // found.
                if (minDiff > 1.2 * tol_deformed)
                {
                    res.adequate = false;
                    res.CouldNotFindEquilibrium = true;
                }
                // phi and e0 are taken from the fields written by the latest s() call.
                res.NeutralAxisInfo.phi = phi_ToFind_theta_cur;
                res.NeutralAxisInfo.e0 = e0_ToFind_theta_cur;
            }

            // The forced zero-strain cut keeps each piece on one side of the neutral axis, so
            // FindForceResultants can split tension from compression.
            FindYLocationsToBreak(CLPolygons, res.NeutralAxisInfo.e0, res.NeutralAxisInfo.phi, true);
            ModifiedCLPols = BreakAtSpecifiedYLocations(CLPolygons, res.NeutralAxisInfo.e0, res.NeutralAxisInfo.phi, out OutSideMaterialCurve);

            double z_C, Force_C, z_T, Force_T;
            // Compression and tension resultants with their lever arms, from the pieces just cut.
            FindForceResultants(ModifiedCLPols, res.NeutralAxisInfo.phi, res.NeutralAxisInfo.e0, out Force_C, out Force_T, out z_C, out z_T);
            res.NeutralAxisInfo.Force_T = Force_T;
            res.NeutralAxisInfo.Force_C = Force_C;
            res.NeutralAxisInfo.z_T = z_T;
            res.NeutralAxisInfo.z_C = z_C;

            bool adequate = CheckIfCrossSectionIsAdequate(ModifiedCLPols, res.NeutralAxisInfo.e0, res.NeutralAxisInfo.phi);
            // The conventional check gets the uncut strip list; its out values become the reported
            // stress extremes.
            bool adequate2 = !CheckForConventionalFailure(CLPolygons, res.NeutralAxisInfo.e0, res.NeutralAxisInfo.phi, out double Amin, out double Amax);
            res.MinStress = Amin;
            res.MaxStress = Amax;

            res.StressInformation = new List<StressesPerMaterial>();
            // One record per material that at least one piece uses; unused materials are left out.
            for (int i = 1; i <= analysisModel.Materials.Count; i++)
            {
                StressesPerMaterial strPerMat = new StressesPerMaterial();
                strPerMat.Area = 0;
                strPerMat.MaterialName = analysisModel.Materials[i - 1].name;
                strPerMat.MaxStress = double.MinValue;
                strPerMat.MinStress = double.MaxValue;

                bool exist = false;
                foreach (CurviLinearPolygon pol in ModifiedCLPols)
                {
                    if (pol.MaterialIndex == i - 1)
                    {
                        exist = true;
                        // Stresses at both ends of the piece; the extremes of the curve between
                        // them are not looked for.
                        double StrainValue_left = res.NeutralAxisInfo.e0 + res.NeutralAxisInfo.phi * pol.Point1.y;
                        double StrainValue_leftStress = analysisModel.Materials[pol.MaterialIndex].FindStressAtStrain(StrainValue_left);
                        double StrainValue_right = res.NeutralAxisInfo.e0 + res.NeutralAxisInfo.phi * pol.Point3.y;
                        double StrainValue_rightStress = analysisModel.Materials[pol.MaterialIndex].FindStressAtStrain(StrainValue_right);
                        if (StrainValue_rightStress > strPerMat.MaxStress)
                        {
                            strPerMat.MaxStress = StrainValue_rightStress;
                            // Locations are rotated back by -theta into the global frame.
                            strPerMat.MaxStressLocation = (pol.Point3).RotateSystem(-res.NeutralAxisInfo.theta);
                        }
                        if (StrainValue_leftStress > strPerMat.MaxStress)
                        {
                            strPerMat.MaxStress = StrainValue_leftStress;
                            strPerMat.MaxStressLocation = (pol.Point1).RotateSystem(-res.NeutralAxisInfo.theta);
                        }

                        if (StrainValue_rightStress < strPerMat.MinStress)
                        {
                            strPerMat.MinStress = StrainValue_rightStress;
                            strPerMat.MinStressLocation = (pol.Point3).RotateSystem(-res.NeutralAxisInfo.theta);
                        }
                        if (StrainValue_leftStress < strPerMat.MinStress)
                        {
                            strPerMat.MinStress = StrainValue_leftStress;
                            strPerMat.MinStressLocation = (pol.Point1).RotateSystem(-res.NeutralAxisInfo.theta);
                        }

                        if (pol.IsReinforcementAndHandleAsConcLoad)
                        {
                            // Point bars add their circle area pi*r^2.
                            strPerMat.Area += Math.PI * pol.RightSegment.Radius * pol.RightSegment.Radius;
                            continue;
                        }

                        // Integrations[0, 0] holds the area computed when FindForceResultants
                        // integrated these same pieces.
                        strPerMat.Area += pol.Integrations[0, 0];
                    }
                }
                if (exist)
                {
                    res.StressInformation.Add(strPerMat);
                }
            }

            // Adequate only if equilibrium was found and both the curve and the conventional
            // checks pass.
            res.adequate = res.adequate && adequate && adequate2;

            //Detecting reinforcement forces individually
            Solver SReinfs = new Solver();
            SReinfs.analysisModel.Materials = analysisModel.Materials;
            SReinfs.analysisModel.CalculationParams = analysisModel.CalculationParams;
            foreach (Polygon pol in analysisModel.Polygons)
            {
                if (pol.IsReinforcement)
                {
                    double N;
                    double My;
                    double Mz;
                    List<Polygon> _Pols = new List<Polygon>();
                    _Pols.Add(pol);
                    // Each bar is evaluated alone on the final plane, and only its axial force is
                    // kept.
                    SReinfs.CalculateForcesForPolygons(_Pols, res.NeutralAxisInfo.e0, res.NeutralAxisInfo.phi, res.NeutralAxisInfo.theta, out N, out My, out Mz);
                    res.ReinforcementForces.Add(N);
                }
            }

            return res;
        }

        /// <summary>
        /// Moment-direction error for angle theta_cur. This method writes shared fields
        /// (_CLPolygonsList, the _ToFind_ values, CLPolygons), so calls must not run in parallel.
        /// The caller reads phi_ToFind_theta_cur and e0_ToFind_theta_cur afterwards.
        /// </summary>
        double s(double theta_cur)
        {
            //function that finds curvature for every theta, while moments exist. Then easy to find moments. End
            theta_cur = theta_cur % (2 * Math.PI);

            // Preprocessing for this angle, which replaces CLPolygons and clPcr.
            CLPolygons = Preproccessing(true, theta_cur);
            _Nx = NxcT_ToFind_theta_cur;
            _theta = theta_cur;
            _T1 = T1_ToFind_theta_cur;
            _T2 = T2_ToFind_theta_cur;
            _Myc0 = My0_ToFind_theta_cur;
            _Mzc0 = Mz0_ToFind_theta_cur;




            // Clones so the root search's cuts stay off the CLPolygons strips.
            _CLPolygonsList = new List<CurviLinearPolygon>();
            foreach (CurviLinearPolygon clp in CLPolygons)
            {
                _CLPolygonsList.Add(clp.Clone());
            }

            // Starts from the rough bound and halves toward a feasible curvature.
            double phi = AbsmaxPhi_estimation;

            int counter_forLoop = 1;
            int max_forLoop = 100;
            bool feasible = false;
            // Halves the curvature from the rough upper estimate until the plane is adequate and
            // passes the conventional checks, for at most 100 halvings. The loop halves once more
            // after success, so one doubling afterwards restores the feasible value.
            while (!feasible)
            {
                bool converged;
                // Serial Find_e0, since s() is called one angle at a time by the minimiser.
                double e0 = Find_e0(_Nx, phi, theta_cur, out converged, _CLPolygonsList);
                FindYLocationsToBreak(_CLPolygonsList, e0, phi, false);
                bool OutSideMaterialCurve;
                List<CurviLinearPolygon> clps = BreakAtSpecifiedYLocations(_CLPolygonsList, e0, phi, out OutSideMaterialCurve);

                bool adequate = true;
                if (converged)
                {
                    adequate = CheckIfCrossSectionIsAdequate(clps, e0, phi);
                }

                feasible = adequate;

                if (feasible)
                {
                    feasible = !CheckForConventionalFailure(clps, e0, phi, out double Mzc_cur_max, out double Mzc_cur_mins);
                }


                phi = phi * 0.5;

                if (counter_forLoop >= max_forLoop)
                {
                    break;
                }
                counter_forLoop++;
            }

            if (counter_forLoop <= max_forLoop)
            {
                phi = phi * 2;
            }

            // The bracket may widen until it reaches 10 times the feasible curvature.
            double upperLimit = 10 * phi;
            BrentRootFinder brt = new BrentRootFinder();
            // Stops when the moment residual is within half the load tolerance or the curvature
            // bracket is 1e-8 wide.
            brt.toly = tol_deformed / 2;
            brt.tolx = 0.00000001;
            double phi_final;

            // The first bracket is [0, half the feasible curvature].
            double phi_cur = phi / 2;
            // The bracket [0, phi_cur] widens by 1.5 each time until Brent finds a sign change, up
            // to 10 times the feasible curvature. Curvature is searched only as non-negative;
            // theta carries the direction.
            while (!brt.zbrent(Get_s_forPhi, 0, phi_cur, out phi_final))
            {
                if (phi_cur >= upperLimit)
                {
                    break;
                }
                phi_cur = phi_cur * 1.5;
            }
            // Evaluating at phi_final refreshes _Myc, _Mzc and _e0, so they describe the returned
            // curvature rather than Brent's last trial.
            double outmin = Math.Abs(Get_s_forPhi(phi_final));




            // _e0 now belongs to phi_final, thanks to the call above.
            e0_ToFind_theta_cur = _e0;
            phi_ToFind_theta_cur = phi_final;

            double T1_final = _Myc - My0_ToFind_theta_cur;
            double T2_final = _Mzc - Mz0_ToFind_theta_cur;
            // Distance between the found and target moment-change vectors, so both direction and
            // size count. Example: target (30, 40) and found (40, 30) give about 14.1.
            return Math.Abs(Math.Sqrt(Math.Pow(T1_final - T1_ToFind_theta_cur, 2) + Math.Pow(T2_final - T2_ToFind_theta_cur, 2)));
        }

        /// <summary>
        /// Solves for e0 so that the axial force equals _N at curvature _phi. Four brackets are
        /// tried in turn, widening the allowed strain range by 0.4 on both sides, then on one side,
        /// then on the other, then not at all. A root on or beyond min_strain or max_strain is
        /// rejected in favour of the next bracket. min_strain and max_strain must already be set by
        /// a preprocessing call.
        /// </summary>
        double Find_e0(double _N, double _phi, double theta, out bool found, List<CurviLinearPolygon> CLPolygonsList)
        {
            // Read from the fields, so a preprocessing must have stored them first.
            double maxAllowable_strain = max_strain;
            double minAllowable_strain = min_strain;

            _BrentRootFinder brt1 = new _BrentRootFinder();
            // Force tolerance is half the relative error times |_N|, so _N = 0 requests an exact
            // zero.
            brt1.toly = (analysisModel.CalculationParams.RelativeTargetError) * Math.Abs(_N) / 2;
            double e0_res;

            // Example: min_strain -0.0035 and max_strain 0.01 give the first bracket [-0.4035,
            // 0.41].
            found = brt1.zbrent(AxialForceError, minAllowable_strain - 0.4, maxAllowable_strain + 0.4, out e0_res, _N, _phi, CLPolygonsList);
            // A root is rejected when it is on or beyond either limit, even if Brent converged.
            if (!found || (found && (e0_res <= min_strain || e0_res >= max_strain)))
            {
                found = brt1.zbrent(AxialForceError, minAllowable_strain - 0.4, maxAllowable_strain, out e0_res, _N, _phi, CLPolygonsList);
                if (!found || (found && (e0_res <= min_strain || e0_res >= max_strain)))
                {
                    found = brt1.zbrent(AxialForceError, minAllowable_strain, maxAllowable_strain + 0.4, out e0_res, _N, _phi, CLPolygonsList);
                    if (!found || (found && (e0_res <= min_strain || e0_res >= max_strain)))
                    {
                        // The last bracket's result is returned without the range test.
                        found = brt1.zbrent(AxialForceError, minAllowable_strain, maxAllowable_strain, out e0_res, _N, _phi, CLPolygonsList);
                    }
                }
            }

            return e0_res;
        }

        /// <summary>
        /// Same four-bracket search as Find_e0, using the parallel force sum.
        /// </summary>
        double Find_e0_Parallel(double _N, double _phi, double theta, out bool found, List<CurviLinearPolygon> CLPolygonsList)
        {
            double maxAllowable_strain = max_strain;
            double minAllowable_strain = min_strain;

            _BrentRootFinder brt1 = new _BrentRootFinder();
            // Same tolerance rule as Find_e0.
            brt1.toly = (analysisModel.CalculationParams.RelativeTargetError) * Math.Abs(_N) / 2;
            double e0_res;

            found = brt1.zbrent(AxialForceErrorParallel, minAllowable_strain - 0.4, maxAllowable_strain + 0.4, out e0_res, _N, _phi, CLPolygonsList);
            if (!found || (found && (e0_res <= min_strain || e0_res >= max_strain)))
            {
                found = brt1.zbrent(AxialForceErrorParallel, minAllowable_strain - 0.4, maxAllowable_strain, out e0_res, _N, _phi, CLPolygonsList);
                if (!found || (found && (e0_res <= min_strain || e0_res >= max_strain)))
                {
                    found = brt1.zbrent(AxialForceErrorParallel, minAllowable_strain, maxAllowable_strain + 0.4, out e0_res, _N, _phi, CLPolygonsList);
                    if (!found || (found && (e0_res <= min_strain || e0_res >= max_strain)))
                    {
                        // As in Find_e0, the result of the narrowest bracket is returned
                        // unchecked.
                        found = brt1.zbrent(AxialForceErrorParallel, minAllowable_strain, maxAllowable_strain, out e0_res, _N, _phi, CLPolygonsList);
                    }
                }
            }

            return e0_res;
        }

        double AxialForceError(double e0, double N_toFind_e0, double phi_toFind_e0, List<CurviLinearPolygon> CLPolygonsList)
        {
            bool OutSideMaterialCurve = false;
            // Each evaluation cuts the strips for the trial e0, because the breakpoints move with
            // e0.
            FindYLocationsToBreak(CLPolygonsList, e0, phi_toFind_e0, false);
            List<CurviLinearPolygon> ModifiedCLPols = BreakAtSpecifiedYLocations(CLPolygonsList, e0, phi_toFind_e0, out OutSideMaterialCurve);

            StressResultants strresultants = new StressResultants();
            strresultants.Materials = analysisModel.Materials;
            strresultants.phi = phi_toFind_e0;
            strresultants.e0 = e0;
            double NxcT_cur = 0;
            foreach (CurviLinearPolygon CLPol in ModifiedCLPols)
            {
                strresultants.Get_b_values(CLPol);
                strresultants.Integrations(CLPol, true);
                NxcT_cur = NxcT_cur + strresultants.Nx_j(CLPol);
            }

            // Positive when the target exceeds the section force.
            double Error = (N_toFind_e0 - NxcT_cur);
            return Error;
        }

        double AxialForceErrorParallel(double e0, double N_toFind_e0, double phi_toFind_e0, List<CurviLinearPolygon> CLPolygonsList)
        {
            bool OutSideMaterialCurve = false;
            FindYLocationsToBreak(CLPolygonsList, e0, phi_toFind_e0, false);
            List<CurviLinearPolygon> ModifiedCLPols = BreakAtSpecifiedYLocations(CLPolygonsList, e0, phi_toFind_e0, out OutSideMaterialCurve);

            double[] _SumNj = new double[ModifiedCLPols.Count];

            // Cloned materials for every strip on every evaluation, so parallel bodies share no
            // material state.
            List<Material>[] stripMaterials = new List<Material>[ModifiedCLPols.Count];
            double[] stripPhis = new double[ModifiedCLPols.Count];
            double[] stripE0s = new double[ModifiedCLPols.Count];
            for (int i = 1; i <= ModifiedCLPols.Count; i++)
            {
                stripMaterials[i - 1] = new List<Material>();
                foreach (Material mat in analysisModel.Materials)
                {
                    stripMaterials[i - 1].Add(mat.Clone());
                }
                stripPhis[i - 1] = phi_toFind_e0;
                stripE0s[i - 1] = e0;
            }

            Parallel.For(1, ModifiedCLPols.Count + 1, (i) =>
            {
                StressResultants strresultants = new StressResultants();
                strresultants.Materials = stripMaterials[i - 1];
                strresultants.phi = stripPhis[i - 1];
                strresultants.e0 = stripE0s[i - 1];
                CurviLinearPolygon CLPol = ModifiedCLPols[i - 1];
                strresultants.Get_b_values(CLPol);
                strresultants.Integrations(CLPol, true);
                _SumNj[i - 1] = strresultants.Nx_j(CLPol);
            });
            // Summed after the parallel loop so no two threads add to one total.
            double NxcT_cur = _SumNj.Sum();

            double Error = (N_toFind_e0 - NxcT_cur);
            return Error;
        }

        /// <summary>
        /// Evaluates a given strain plane (e0, phi at angle theta): resultants in the global frame,
        /// stress extremes per material, tension and compression resultants, adequacy, and
        /// single-bar forces.
        /// </summary>
        public StrainPlaneResults StrainPlaneConfiguration(LoadCaseStrainPlane lCase)
        {
            StrainPlaneResults res = new StrainPlaneResults(lCase.Name);
            res.adequate = true;

            double phi = lCase.phi;
            // Stores the strain range for this angle and rebuilds the strips.
            CLPolygons = PreproccessingOfCrossSection(true, lCase.theta, out min_strain, out max_strain);
            double e0 = lCase.e0;
            FindYLocationsToBreak(CLPolygons, e0, phi, false);
            bool OutSideMaterialCurve;
            List<CurviLinearPolygon> ModifiedCLPols = BreakAtSpecifiedYLocations(CLPolygons, e0, phi, out OutSideMaterialCurve);

            double NxcT_cur = 0;
            double Myc_cur = 0;
            double Mzc_cur = 0;
            double[] _SumNj = new double[ModifiedCLPols.Count];
            double[] _SumMyj = new double[ModifiedCLPols.Count];
            double[] _SumMzj = new double[ModifiedCLPols.Count];

            List<Material>[] stripMaterials = new List<Material>[ModifiedCLPols.Count];
            double[] stripPhis = new double[ModifiedCLPols.Count];
            double[] stripE0s = new double[ModifiedCLPols.Count];
            for (int i = 1; i <= ModifiedCLPols.Count; i++)
            {
                stripMaterials[i - 1] = new List<Material>();
                foreach (Material mat in analysisModel.Materials)
                {
                    stripMaterials[i - 1].Add(mat.Clone());
                }
                stripPhis[i - 1] = phi;
                stripE0s[i - 1] = e0;
            }

            // A serial loop, though each strip still gets its own cloned materials.
            for (int i = 1; i <= ModifiedCLPols.Count; i++)
            {
                StressResultants strresultants = new StressResultants();
                strresultants.Materials = stripMaterials[i - 1];
                strresultants.phi = stripPhis[i - 1];
                strresultants.e0 = stripE0s[i - 1];
                CurviLinearPolygon CLPol = ModifiedCLPols[i - 1];
                strresultants.Get_b_values(CLPol);
                strresultants.Integrations(CLPol, false);
                _SumNj[i - 1] = strresultants.Nx_j(CLPol);
                _SumMyj[i - 1] = strresultants.My_j(CLPol);
                _SumMzj[i - 1] = -(strresultants.Mz_j(CLPol));
            }
            NxcT_cur = _SumNj.Sum();
            Myc_cur = _SumMyj.Sum();
            Mzc_cur = _SumMzj.Sum();

            res.N = NxcT_cur;
            double z_u_Mc, y_u_Mc;
            // Moments are rotated back to the global frame, as the load case gives its plane in
            // the rotated frame.
            Tools.TransformMoments(-(lCase.theta), Myc_cur, Mzc_cur, out z_u_Mc, out y_u_Mc);
            res._My = z_u_Mc;
            res.Mz = y_u_Mc;

            // The forced zero-strain cut prepares the tension and compression split.
            FindYLocationsToBreak(CLPolygons, e0, phi, true);
            ModifiedCLPols = BreakAtSpecifiedYLocations(CLPolygons, e0, phi, out OutSideMaterialCurve);
            FindForceResultants(ModifiedCLPols, phi, e0, out double Force_C, out double Force_T, out double z_C, out double z_T);
            res.Force_T = Force_T;
            res.Force_C = Force_C;
            res.z_T = z_T;
            res.z_C = z_C;

            bool adequate = CheckIfCrossSectionIsAdequate(ModifiedCLPols, e0, phi);
            // As in DeformedConfiguration, the conventional check runs on the uncut strips and
            // supplies the reported stress extremes.
            bool adequate2 = !CheckForConventionalFailure(CLPolygons, e0, phi, out double Amin, out double Amax);
            res.MinStress = Amin;
            res.MaxStress = Amax;


            res.StressInformation = new List<StressesPerMaterial>();
            for (int i = 1; i <= analysisModel.Materials.Count; i++)
            {
                StressesPerMaterial strPerMat = new StressesPerMaterial();
                strPerMat.Area = 0;
                strPerMat.MaterialName = analysisModel.Materials[i - 1].name;
                strPerMat.MaxStress = double.MinValue;
                strPerMat.MinStress = double.MaxValue;

                bool exist = false;
                foreach (CurviLinearPolygon pol in ModifiedCLPols)
                {
                    if (pol.MaterialIndex == i - 1)
                    {
                        exist = true;
                        double StrainValue_left = e0 + phi * pol.Point1.y;
                        double StrainValue_leftStress = analysisModel.Materials[pol.MaterialIndex].FindStressAtStrain(StrainValue_left);
                        double StrainValue_right = e0 + phi * pol.Point3.y;
                        double StrainValue_rightStress = analysisModel.Materials[pol.MaterialIndex].FindStressAtStrain(StrainValue_right);
                        if (StrainValue_rightStress > strPerMat.MaxStress)
                        {
                            strPerMat.MaxStress = StrainValue_rightStress;
                            strPerMat.MaxStressLocation = (pol.Point3).RotateSystem(-lCase.theta);
                        }
                        if (StrainValue_leftStress > strPerMat.MaxStress)
                        {
                            strPerMat.MaxStress = StrainValue_leftStress;
                            strPerMat.MaxStressLocation = (pol.Point1).RotateSystem(-lCase.theta);
                        }

                        if (StrainValue_rightStress < strPerMat.MinStress)
                        {
                            strPerMat.MinStress = StrainValue_rightStress;
                            strPerMat.MinStressLocation = (pol.Point3).RotateSystem(-lCase.theta);
                        }
                        if (StrainValue_leftStress < strPerMat.MinStress)
                        {
                            strPerMat.MinStress = StrainValue_leftStress;
                            strPerMat.MinStressLocation = (pol.Point1).RotateSystem(-lCase.theta);
                        }

                        if (pol.IsReinforcementAndHandleAsConcLoad)
                        {
                            strPerMat.Area += Math.PI * pol.RightSegment.Radius * pol.RightSegment.Radius;
                            continue;
                        }

                        // Area from the integration FindForceResultants just ran on these pieces.
                        strPerMat.Area += pol.Integrations[0, 0];
                    }
                }
                if (exist)
                {
                    res.StressInformation.Add(strPerMat);
                }
            }

            res.adequate = res.adequate && adequate && adequate2;

            // Per-bar forces, computed the same way as in DeformedConfiguration.
            Solver SReinfs = new Solver();
            SReinfs.analysisModel.Materials = analysisModel.Materials;
            SReinfs.analysisModel.CalculationParams = analysisModel.CalculationParams;
            foreach (Polygon pol in analysisModel.Polygons)
            {
                if (pol.IsReinforcement)
                {
                    double N;
                    double My;
                    double Mz;
                    List<Polygon> _Pols = new List<Polygon>();
                    _Pols.Add(pol);
                    SReinfs.CalculateForcesForPolygons(_Pols, e0, phi, lCase.theta, out N, out My, out Mz);
                    res.ReinforcementForces.Add(N);
                } 
            }
            return res;
        }
        /// <summary>
        /// Area per material, indexed like model.Materials. Point reinforcement is switched to
        /// integrated circles here, so bars count with their full area.
        /// </summary>
        public List<double> CalculateAreasPerMaterial(AnalysisModel model)
        {
            List<double> areas = new List<double>();

            // Assigning through the property pads the model's curves for this helper solver.
            Solver s = new Solver();
            s.analysisModel = model;
            // Serial preprocessing at angle 0; area does not depend on the angle.
            List<CurviLinearPolygon> CLPolygons = s.Preproccessing(false, 0);

            int index = 0;
            foreach (Material mat in model.Materials)
            {
                double AreaSum = 0;
                foreach (CurviLinearPolygon CLPol in CLPolygons)
                {
                    if (CLPol.MaterialIndex == index)
                    {
                        // Flips the flag on these strips so bars are integrated as full circles
                        // rather than skipped as point loads.
                        CLPol.IsReinforcementAndHandleAsConcLoad = false;
                        StressResultants strresultants = new StressResultants();
                        strresultants.Integrations(CLPol, true);
                        AreaSum += CLPol.Integrations[0, 0];
                    }
                }
                areas.Add(AreaSum);
                index++;
            }

            return areas;
        }

        /// <summary>
        /// Each call rebuilds a padded Solver from Pols and resets the sums, so the result reflects
        /// only the last pass over Pols. Point bars use stress at the centre times pi*r^2.
        /// </summary>
        public void CalculateForcesForPolygons(List<Polygon> Pols, double e0, double phiRad, double thetaRad, out double Nj, out double Myj, out double Mzj)
        {
            Nj = 0; Myj = 0; Mzj = 0;

            foreach (Polygon pol in Pols)
            {
                // A new solver per polygon, each built from the whole Pols list, so each pass
                // covers every polygon in Pols.
                Solver anotherSolver = new Solver();
                anotherSolver.analysisModel.Polygons = Pols;
                // Cloned materials, padded anew by setAnalysisModel, so the calling solver's
                // curves are not changed.
                anotherSolver.analysisModel.Materials = analysisModel.Materials.ConvertAll(m => m.Clone());
                anotherSolver.analysisModel.CalculationParams = analysisModel.CalculationParams;
                anotherSolver.setAnalysisModel();

                List<CurviLinearPolygon> CLPolygons = anotherSolver.PreproccessingOfCrossSection(true, thetaRad, out _, out _);
                anotherSolver.FindYLocationsToBreak(CLPolygons, e0, phiRad, false);
                bool OutSideMaterialCurve;
                List<CurviLinearPolygon> ModifiedCLPols = anotherSolver.BreakAtSpecifiedYLocations(CLPolygons, e0, phiRad, out OutSideMaterialCurve);

                StressResultants strresultants = new StressResultants();
                strresultants.Materials = anotherSolver.analysisModel.Materials;
                strresultants.phi = phiRad;
                strresultants.e0 = e0;
                // Sums reset on every pass, so only the last pass over Pols counts.
                Nj = 0; Myj = 0; Mzj = 0;
                foreach (CurviLinearPolygon CLPol in ModifiedCLPols)
                {
                    if (CLPol.IsReinforcementAndHandleAsConcLoad)
                    {
                        // Stress at the bar centre, from the calling solver's materials.
                        double StrainValue1 = e0 + phiRad * CLPol.RightArcCenter.y;
                        double ss = analysisModel.Materials[CLPol.MaterialIndex].FindStressAtStrain(StrainValue1);
                        double Area = Math.PI * CLPol.RightSegment.Radius * CLPol.RightSegment.Radius;
                        double Nji = ss * Area;
                        Nj = Nj + Nji;
                        // Moments of a point force: N times y, and minus N times x.
                        Myj = Myj + (Nji * CLPol.RightArcCenter.y);
                        Mzj = Mzj + (-Nji * CLPol.RightArcCenter.x);
                        continue;
                    }
                    strresultants.Get_b_values(CLPol);
                    strresultants.Integrations(CLPol, false);
                    double Nji_ = strresultants.Nx_j(CLPol);
                    Nj = Nj + Nji_;
                    Myj = Myj + strresultants.My_j(CLPol);
                    Mzj = Mzj + (-strresultants.Mz_j(CLPol));
                }
            }
        }

        /// <summary>
        /// Extreme concrete y and extreme bar positions in the rotated frame. h = concrete height;
        /// static_d = top concrete fibre to the lowest bar centre. Yield strains come from the
        /// extreme bars that are not point-loads; if there are none they stay 0.
        /// </summary>
        internal void FindConcreteSectionData(List<CurviLinearPolygon> CLPols, out double h, out double static_d, out double yMax_conc, out double yMin_conc, out double yMax_reinfCenter, out double yMin_reinfCenter, out double yMax_reinf, out double yMin_reinf, out double YieldStrainLowerReinforcement, out double YieldStrainUpperReinforcement)
        {
            yMax_conc = double.MinValue;
            yMax_reinf = double.MinValue;
            yMax_reinfCenter = double.MinValue;
            yMin_conc = double.MaxValue;
            yMin_reinf = double.MaxValue;
            yMin_reinfCenter = double.MaxValue;
            YieldStrainLowerReinforcement = 0;
            YieldStrainUpperReinforcement = 0;

            foreach (CurviLinearPolygon cl in CLPols)
            {
                if (analysisModel.Materials[cl.MaterialIndex].Type == Material.MaterialType.Concrete)
                {
                    // All four corners take part, so the concrete extremes cover curved strips
                    // too.
                    yMax_conc = Math.Max(yMax_conc, Math.Max(Math.Max(cl.Point1.y, cl.Point2.y), Math.Max(cl.Point3.y, cl.Point4.y)));
                    yMin_conc = Math.Min(yMin_conc, Math.Min(Math.Min(cl.Point1.y, cl.Point2.y), Math.Min(cl.Point3.y, cl.Point4.y)));
                }
                else if (analysisModel.Materials[cl.MaterialIndex].Type == Material.MaterialType.Reinforcement)
                {
                    // The comparison uses the current edge value, so a bar counts as lowest when
                    // its centre is below the lowest edge found so far.
                    if (cl.LeftArcCenter.y < yMin_reinf)
                    {
                        yMin_reinfCenter = cl.LeftArcCenter.y;
                        //also for checking min steel rebar ratio
                        if (cl.IsReinforcementAndHandleAsConcLoad)
                        {
                            // Point bars have no radius, so their edge is their centre.
                            yMin_reinf = cl.LeftArcCenter.y;
                        }
                        else
                        {
                            yMin_reinf = cl.LeftArcCenter.y - cl.RightSegment.Radius;
                            // Yield strain is taken only from bars that have a radius.
                            YieldStrainLowerReinforcement = analysisModel.Materials[cl.MaterialIndex].eyd_Reinforcement;
                        }
                    }
                    if (cl.LeftArcCenter.y > yMax_reinf)
                    {
                        yMax_reinfCenter = cl.LeftArcCenter.y;
                        if (cl.IsReinforcementAndHandleAsConcLoad)
                        {
                            yMax_reinf = cl.LeftArcCenter.y;
                        }
                        else
                        {
                            yMax_reinf = cl.LeftArcCenter.y + cl.RightSegment.Radius;
                            YieldStrainUpperReinforcement = analysisModel.Materials[cl.MaterialIndex].eyd_Reinforcement;
                        }
                    }
                }
            }

            // Example: concrete from -0.3 to 0.3 and lowest bar centre at -0.25 give h 0.6 and
            // static_d 0.55.
            h = yMax_conc - yMin_conc;
            static_d = yMax_conc - yMin_reinfCenter;
        }

        /// <summary>
        /// Concrete area only: reinforcement polygons are dropped before integrating.
        /// </summary>
        public double FindConcreteArea(AnalysisModel anModel)
        {
            AnalysisModel newAnModel = (AnalysisModel)(anModel.Clone());
            // The clone's polygon list is emptied and refilled with non-bar copies.
            newAnModel.Polygons.Clear();
            foreach (Polygon Pol in anModel.Polygons)
            {
                if (!Pol.IsReinforcement)
                {
                    newAnModel.Polygons.Add(Pol.Clone());
                }
            }

            // Area per material of the bar-free model; only the concrete entries are summed.
            List<double> Areas = CalculateAreasPerMaterial(newAnModel);

            double Concrete_AreaSum = 0;

            int counter = 0;
            foreach (Material mat in newAnModel.Materials)
            {
                if (mat.Type == Material.MaterialType.Concrete)
                {
                    Concrete_AreaSum += Areas[counter];
                }
                counter++;
            }
            return Concrete_AreaSum;
        }

        /// <summary>
        /// Bars are circles of radius Segments[0].Radius. Fixed bars count toward As_const, the
        /// rest toward As_var.
        /// </summary>
        public void FindReinfArea(AnalysisModel anModel, out double As_const, out double As_var)
        {
            As_const = 0;
            As_var = 0;
            foreach (Polygon pol in anModel.Polygons)
            {
                if (pol.IsReinforcement)
                {
                    // A bar is a circle whose first segment carries the radius.
                    double radius = pol.Segments[0].Radius;
                    double Area = Math.PI * radius * radius;
                    if (pol.KeepConstantDuringDesign)
                    {
                        As_const = As_const + Area;
                    }
                    else
                    {
                        As_var = As_var + Area;
                    }
                }
            }
        }

        /// <summary>
        /// Moves each variable bar's P1 and P2 so its radius is scaled by delta about its centre.
        /// Fixed bars and other polygons are copied unchanged.
        /// </summary>
        public List<Polygon> FindPolygonsAfterReinfScale(double delta, List<Polygon> Pols)
        {
            List<Polygon> newpols = new List<Polygon>();
            foreach (Polygon pol in Pols)
            {
                Polygon npol = pol.Clone();
                if (npol.IsReinforcement)
                {
                    if (!npol.KeepConstantDuringDesign)
                    {
                        // The new point lies at the scaled distance from the centre along the old
                        // P1.
                        Point newPoint1 = Tools.FindNewP2AfterScale(npol.Segments[0].ArcCenter, npol.Segments[0].P1, delta);
                        npol.Segments[0].P1 = newPoint1.Clone();
                        // P1 and P2 are the same point, so the first segment still closes the
                        // circle.
                        npol.Segments[0].P2 = newPoint1.Clone();
                    }
                }
                newpols.Add(npol);
            }

            return newpols;
        }

        /// <summary>
        /// Changes GrowFactor on the passed polygons, normalised so the first variable bar has 1.
        /// The copies get radius firstRadius * sqrt(GrowFactor), so bar areas keep their GrowFactor
        /// ratios.
        /// </summary>
        public List<Polygon> FindInitialPolygonsForRCDesign(List<Polygon> Pols)
        {
            bool growMaxIsFound = false;
            double delta_grow = 0;
            foreach (Polygon pol in Pols)
            {
                if (pol.IsReinforcement)
                {
                    if (!pol.KeepConstantDuringDesign)
                    {
                        if (!growMaxIsFound)
                        {
                            // Example: grow factors 2, 4 and 1 give delta_grow 0.5 and normalised
                            // factors 1, 2 and 0.5.
                            delta_grow = 1 / pol.GrowFactor;
                            growMaxIsFound = true;
                        }

                        pol.GrowFactor = pol.GrowFactor * delta_grow;
                    }
                }
            }

            double delta_locChange = 0;

            bool delta_locChangeFound = false;
            List<Polygon> newPols = new List<Polygon>();
            foreach (Polygon pol in Pols)
            {
                Polygon cpy = pol.Clone();
                if (cpy.IsReinforcement)
                {
                    if (!cpy.KeepConstantDuringDesign)
                    {
                        if (!delta_locChangeFound)
                        {
                            // The radius of the first variable bar, read from the passed list, is
                            // the base for every copy.
                            delta_locChange = pol.Segments[0].Radius;
                            delta_locChangeFound = true;
                        }

                        // Example: base radius 0.01 and GrowFactor 2 give 0.01414, which doubles
                        // the area.
                        double newLocChange = delta_locChange * Math.Sqrt(cpy.GrowFactor);
                        // The new point is placed to the right of the centre at the new radius.
                        Point newPoint1 = new Point(cpy.Segments[0].ArcCenter.x + newLocChange, cpy.Segments[0].ArcCenter.y);
                        cpy.Segments[0].P1 = newPoint1.Clone();
                        cpy.Segments[0].P2 = newPoint1.Clone();
                    }
                }
                newPols.Add(cpy);
            }

            return newPols;
        }

        /// <summary>
        /// True when any strip end reaches a limit from the analysis parameters: concrete crushing,
        /// reinforcement yield in the checked sign, or one of the stop criteria for other
        /// materials. MinStress and MaxStress are the extreme end stresses of all strips.
        /// </summary>
        private bool CheckForConventionalFailure(List<CurviLinearPolygon> _clPolygons, double e0, double phi, out double MinStress, out double MaxStress)
        {
            MinStress = double.MaxValue;
            MaxStress = double.MinValue;
            foreach (CurviLinearPolygon cl in _clPolygons)
            {
                // Stress extremes come from both ends of every strip, before any check can return
                // early.
                foreach (double y in new[] { cl.Point1.y, cl.Point3.y })
                {
                    double stress = analysisModel.Materials[cl.MaterialIndex].FindStressAtStrain(e0 + phi * y);
                    MinStress = Math.Min(MinStress, stress);
                    MaxStress = Math.Max(MaxStress, stress);
                }
            }
            List<CurviLinearPolygon> newCLPols = new List<CurviLinearPolygon>();
            // Clones, although the checks below only read them.
            foreach (CurviLinearPolygon pol in _clPolygons)
            {
                newCLPols.Add(pol.Clone());
            }

            foreach (CurviLinearPolygon cl in newCLPols)
            {
                Material mat = analysisModel.Materials[cl.MaterialIndex];
                bool YieldedLeft = false;
                bool YieldedRight = false;
                double eleft = e0 + phi * cl.Point1.y;
                double stressL = mat.FindStressAtStrain(eleft, out YieldedLeft);
                double eright = e0 + phi * cl.Point3.y;
                double stressR = mat.FindStressAtStrain(eright, out YieldedRight);

                if (mat.Type == Material.MaterialType.Concrete)
                {
                    //Note that the following code is ONLY correct when dealing with concrete.
                    //But, for other materials it can cause unexpected results since YieldedLeft/YieldedRight is for yield in tension while both ends are in compression.
                    if (analysisModel.AnalysisParams.AnalysisParams_ConcreteData.CurveType_Compression == AnalysisParameters_ConcreteData.ConcreteCurve_CompressionPart.Type3_Bilinear)
                    {
                        // For an elastic-perfectly-plastic concrete curve, crushing is judged by
                        // the confined ultimate strain. Other curve types rely on the yield flag
                        // from FindStressAtStrain.
                        double ecu = analysisModel.AnalysisParams.AnalysisParams_ConcreteData.ecu * analysisModel.AnalysisParams.AnalysisParams_ConcreteData.ecu_confinedFactor;
                        // Compression is negative, so a strain below the negative ecu means
                        // crushing.
                        if (eleft < 0 && eleft < ecu)
                        {
                            return true;
                        }
                        if (eright < 0 && eright < ecu)
                        {
                            return true;
                        }
                    }
                    else
                    {
                        if (eleft < 0 && YieldedLeft)
                        {
                            return true;
                        }
                        if (eright < 0 && YieldedRight)
                        {
                            return true;
                        }
                    }
                }
                else if (mat.Type == Material.MaterialType.Reinforcement)
                {
                    // With the compressive part ignored, only yield at positive strain counts.
                    if (analysisModel.AnalysisParams.AnalysisParams_ReinforcementData.IgnoreCompressivePart)
                    {
                        if (YieldedLeft && eleft > 0)
                        {
                            return true;
                        }
                        if (YieldedRight && eright > 0)
                        {
                            return true;
                        }
                    }
                    else
                    {
                        if (YieldedLeft || YieldedRight)
                        {
                            return true;
                        }
                    }
                }
                else //ANAOtherMaterials
                {
                    // Parameters are found by material name; List.Find returns null when no entry
                    // matches, so each other material needs an entry.
                    AnalysisParametersOtherMaterial param = analysisModel.AnalysisParams.AnalysisParams_OtherMaterial.Find(t => (t.MaterialName == mat.name));
                    double maxStress = mat.MaxStress;
                    double maxStrain = mat.MaxStress_Strain;
                    double minStress = mat.MinStress;
                    double minStrain = mat.MinStress_Strain;
                    // Every stop rule below applies only when the whole curve is not in use.
                    if (!param.UseWholeStressStrainCurve)
                    {
                        if (param.StopWhenReachingMaxMinStress)
                        {
                            // Any end reaching the curve's own stress or strain extremes stops the
                            // analysis.
                            if (stressL >= maxStress || stressL <= minStress || stressR >= maxStress || stressR <= minStress || eleft >= maxStrain || eleft <= minStrain || eright >= maxStrain || eright <= minStrain)
                            {
                                return true;
                            }
                        }
                        if (param.StopAtPositiveStressValue)
                        {
                            if ((stressL > 0 && stressL >= param.PositiveStressValueToStop) || (stressR > 0 && stressR >= param.PositiveStressValueToStop))
                            {
                                return true;
                            }
                        }
                        if (param.StopAtNegativeStressValue)
                        {
                            if ((stressL < 0 && stressL <= param.NegativeStressValueToStop) || (stressR < 0 && stressR <= param.NegativeStressValueToStop))
                            {
                                return true;
                            }
                        }
                        if (param.StopAtPositiveStrainValue)
                        {
                            if ((eleft > 0 && eleft >= param.PositiveStrainValueToStop) || (eright > 0 && eright >= param.PositiveStrainValueToStop))
                            {
                                return true;
                            }
                        }
                        if (param.StopAtNegativeStrainValue)
                        {
                            if ((eleft < 0 && eleft <= param.NegativeStrainValueToStop) || (eright < 0 && eright <= param.NegativeStrainValueToStop))
                            {
                                return true;
                            }
                        }
                        if (param.StopPositiveStrainAtDefinedPoint)
                        {
                            // The check point lies a set distance inside from the extreme fibre
                            // with the larger positive strain, using zUp and zDown from the last
                            // preprocessing. It is tested only on the strip that contains it.
                            double eDown = e0 + phi * zDown;
                            double eUp = e0 + phi * zUp;
                            double yForChecking = 0;
                            if (eDown > 0 && eUp > 0)
                            {
                                if (eDown > eUp)
                                {
                                    yForChecking = zDown + param.DefinedPointPositiveStrainFromFiberUnderMostPositiveStrain;
                                }
                                else
                                {
                                    yForChecking = zUp - param.DefinedPointPositiveStrainFromFiberUnderMostPositiveStrain;
                                }
                            }
                            else if (eDown > 0)
                            {
                                yForChecking = zDown + param.DefinedPointPositiveStrainFromFiberUnderMostPositiveStrain;
                            }
                            else
                            {
                                yForChecking = zUp - param.DefinedPointPositiveStrainFromFiberUnderMostPositiveStrain;
                            }

                            if (yForChecking >= cl.Point1.y && yForChecking <= cl.Point3.y)
                            {
                                if (e0 + phi * yForChecking > param.PositiveStrainLimit)
                                {
                                    return true;
                                }
                            }
                        }

                        if (param.StopNegativeStrainAtDefinedPoint)
                        {
                            // The mirror of the positive check for the most compressed fibre.
                            double eDown = e0 + phi * zDown;
                            double eUp = e0 + phi * zUp;
                            double yForChecking = 0;
                            if (eDown < 0 && eUp < 0)
                            {
                                if (eDown < eUp)
                                {
                                    yForChecking = zDown + param.DefinedPointNegativeStrainFromFiberUnderMostNegativeStrain;
                                }
                                else
                                {
                                    yForChecking = zUp - param.DefinedPointNegativeStrainFromFiberUnderMostNegativeStrain;
                                }
                            }
                            else if (eDown < 0)
                            {
                                yForChecking = zDown + param.DefinedPointNegativeStrainFromFiberUnderMostNegativeStrain;
                            }
                            else
                            {
                                yForChecking = zUp - param.DefinedPointNegativeStrainFromFiberUnderMostNegativeStrain;
                            }

                            if (yForChecking >= cl.Point1.y && yForChecking <= cl.Point3.y)
                            {
                                if (e0 + phi * yForChecking < param.NegativeStrainLimit)
                                {
                                    return true;
                                }
                            }
                        }
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Section properties transformed to the modulus of the base material, each strip weighted
        /// by E_this/E_base. An index of -1 leaves all weights at 1. Iz comes from the section
        /// rotated by pi/2, where it plays the role of Iy.
        /// </summary>
        public InertiaData CalculateInertiaData(int BaseMatIndex)
        {
            //It's assumed that I/E_base = I_transformed * E/E_base
            //Also A/E_base = A_transformed * E/E_base
            double E_base = 1;
            // With index -1 every weight below is 1, which gives plain geometric properties.
            if (BaseMatIndex > -1)
            {
                E_base = analysisModel.Materials[BaseMatIndex].FindPostiveElasticityModulus();
            }

            InertiaData res = new InertiaData();
            double wply, wplz;
            // Plastic properties are computed first; their own preprocessing calls are overwritten
            // by the two below.
            Point PMC = PlasticModuliAndPlasticCenter(out wply, out wplz);
            res.Wply = wply;
            res.Wplz = wplz;
            res.PlasticCenter = new Point(PMC.x, PMC.y);
            List<CurviLinearPolygon> CLPols = PreproccessingOfCrossSection(true, Math.PI / 2, out _, out _);
            List<CurviLinearPolygon> CLPols_2 = PreproccessingOfCrossSection(true, 0, out _, out _);


            double E_diff;
            foreach (CurviLinearPolygon CLPol in CLPols)
            {
                double E_this = 1;
                if (BaseMatIndex > -1)
                {
                    E_this = analysisModel.Materials[CLPol.MaterialIndex].FindPostiveElasticityModulus();
                }
                // Example: base E 30e6 and a steel E of 200e6 give E_diff 0.15, so steel counts
                // 6.67 times.
                E_diff = E_base / E_this;
                double[,] Is = Integrator.I(CLPol, false);
                res.Iz += Is[0, 2] / E_diff;
            }

            foreach (CurviLinearPolygon CLPol in CLPols_2)
            {
                double E_this = 1;
                if (BaseMatIndex > -1)
                {
                    E_this = analysisModel.Materials[CLPol.MaterialIndex].FindPostiveElasticityModulus();
                }
                E_diff = E_base / E_this;
                double[,] Is = Integrator.I(CLPol, false);
                res.A += Is[0, 0] / E_diff;
                res.Iyz += Is[1, 1] / E_diff;
                res.Iy += Is[0, 2] / E_diff;
                res.MomentOfArea_y += Is[0, 1] / E_diff;
                res.MomentOfArea_z += Is[1, 0] / E_diff;
            }

            // Radii of gyration use the uncentred moments of inertia and the transformed area.
            res.GyrationRadiusAboutY = Math.Sqrt(res.Iy / (res.A));
            res.GyrationRadiusAboutZ = Math.Sqrt(res.Iz / (res.A));
            res.Ip = res.Iy + res.Iz;
            // Centroid x comes from MomentOfArea_z and y from MomentOfArea_y.
            res.Centroid = new Point(res.MomentOfArea_z / (res.A), res.MomentOfArea_y / (res.A));

            // Parallel-axis shift to the centroid. Section moduli then use the extreme fibres zUp
            // and zDown recorded by the last preprocessing call, which is the one at angle 0.
            double ly = res.Iy - (res.A) * (res.Centroid.y) * (res.Centroid.y);
            double lz = res.Iz - (res.A) * (res.Centroid.x) * (res.Centroid.x);
            double lyz = res.Iyz - (res.A) * (res.Centroid.x) * (res.Centroid.y);

            res.Wy_up = ly / Math.Abs(zUp - res.Centroid.y);
            res.Wy_down = ly / Math.Abs(zDown - res.Centroid.y);
            res.Wz_right = lz / Math.Abs(yRight - res.Centroid.x);
            res.Wz_left = lz / Math.Abs(yLeft - res.Centroid.x);

            double alpha;
            if (lyz == 0)
            {
                alpha = 0;
            }
            else
            {
                // Principal angle from tan(2*alpha) = -2*Iyz / (Iy - Iz). It is taken as 0 when
                // the product of inertia is zero.
                alpha = 0.5 * Math.Atan((-lyz) / ((ly - lz) / 2));
            }
            // The principal angle is reported in degrees.
            res.PrincipalAngle = alpha / Math.PI * 180;
            // Mohr's circle rotation of the centroidal values to the principal axes.
            res.Iy_principal = (ly + lz) / 2 + (ly - lz) / 2 * Math.Cos(2 * alpha) - lyz * Math.Sin(2 * alpha);
            res.Iz_principal = (ly + lz) / 2 - (ly - lz) / 2 * Math.Cos(2 * alpha) + lyz * Math.Sin(2 * alpha);

            return res;
        }

        /// <summary>
        /// Plastic neutral axis in each direction: the y at which the yield forces on either side
        /// balance. Wpl is the sum of each side's area times the yield-weighted centroid of that
        /// side. Returns the plastic centre as (-y at 90 degrees, y at 0 degrees).
        /// </summary>
        Point PlasticModuliAndPlasticCenter(out double Wply, out double Wplz)
        {
            // Stored in the field because CalcAxialForceError reads it.
            CLPols_PlasticModuli = PreproccessingOfCrossSection(true, 0, out _, out _);

            BrentRootFinder brt1 = new BrentRootFinder();
            StressResultants strresultants = new StressResultants();


            double y_where_yieldForceIsZero = 0;

            // All bars are integrated as areas in the yield-force split.
            foreach (CurviLinearPolygon clp in CLPols_PlasticModuli)
            {
                clp.IsReinforcementAndHandleAsConcLoad = false;
            }

            // Bracketed between the top and bottom extremes of the section just preprocessed.
            // CalcAxialForceError reads CLPols_PlasticModuli, so it must be set first.
            brt1.zbrent(CalcAxialForceError, zUp, zDown, out y_where_yieldForceIsZero);
            foreach (CurviLinearPolygon clp in CLPols_PlasticModuli)
            {
                clp.YtoBreak = new List<double>();
                // Only strips crossing the found line are cut.
                if (y_where_yieldForceIsZero > clp.Point2.y && y_where_yieldForceIsZero < clp.Point3.y)
                {
                    clp.YtoBreak.Add(y_where_yieldForceIsZero);
                }
            }

            bool OutSideMaterialCurve;
            // e0 and phi are 0; the call only cuts the strips at the line.
            List<CurviLinearPolygon> ModifiedCLPols = BreakAtSpecifiedYLocations(CLPols_PlasticModuli, 0, 0, out OutSideMaterialCurve);

            double sum1, sum2, sum3, sum4, sum5, sum6, y_cp_Mz1, y_cp_Mz2;
            sum1 = 0;
            sum2 = 0;
            sum3 = 0;
            sum4 = 0;
            sum5 = 0;
            sum6 = 0;
            foreach (CurviLinearPolygon clp in ModifiedCLPols)
            {
                strresultants.Integrations(clp, false);
                double Area;
                double dist_fromZeroToCentroid;//Signed
                if (clp.IsReinforcementAndHandleAsConcLoad)
                {
                    Area = Math.PI * clp.RightSegment.Radius * clp.RightSegment.Radius;
                    dist_fromZeroToCentroid = clp.LeftSegment.ArcCenter.y;
                }
                else
                {
                    Area = clp.Integrations[0, 0];
                    dist_fromZeroToCentroid = clp.Integrations[0, 1] / clp.Integrations[0, 0];
                }
                if (Area == 0) continue; // zero-height piece left at a bar's centre: 0/0 above

                // A piece counts above the line when either end lies above it, the same rule as in
                // CalcAxialForceError.
                if (clp.Point1.y > y_where_yieldForceIsZero || clp.Point3.y > y_where_yieldForceIsZero)
                {
                    double yieldStress = Area * analysisModel.Materials[clp.MaterialIndex].FindYieldStress();
                    sum1 += yieldStress * dist_fromZeroToCentroid;
                    sum2 += yieldStress;
                    sum3 += Area;
                }
                else
                {
                    double yieldStress = Area * analysisModel.Materials[clp.MaterialIndex].FindYieldStress();
                    sum4 += yieldStress * dist_fromZeroToCentroid;
                    sum5 += yieldStress;
                    sum6 += Area;
                }
            }

            // Yield-weighted centroid of the part above the line.
            y_cp_Mz1 = (sum1) / (sum2);
            y_cp_Mz2 = (sum4) / (sum5);
            // Example: a 1 by 2 rectangle with uniform yield split at 0 gives 1 * 0.5 - 1 * (-0.5)
            // = 1, which is b*h^2/4.
            Wply = sum3 * y_cp_Mz1 - sum6 * y_cp_Mz2;




            double y_where_yieldForceIsZero_2 = 0;
            double sum11, sum22, sum33, sum44, sum55, sum66, y_cp_Mz11, y_cp_Mz22;
            sum11 = 0;
            sum22 = 0;
            sum33 = 0;
            sum44 = 0;
            sum55 = 0;
            sum66 = 0;

            // Same procedure at 90 degrees for the other direction.
            CLPols_PlasticModuli = PreproccessingOfCrossSection(true, Math.PI / 2, out _, out _);
            foreach (CurviLinearPolygon clp in CLPols_PlasticModuli)
            {
                clp.IsReinforcementAndHandleAsConcLoad = false;
            }

            brt1.zbrent(CalcAxialForceError, zUp, zDown, out y_where_yieldForceIsZero_2);
            foreach (CurviLinearPolygon clp in CLPols_PlasticModuli)
            {
                clp.YtoBreak = new List<double>();
                if (y_where_yieldForceIsZero_2 > clp.Point2.y && y_where_yieldForceIsZero_2 < clp.Point3.y)
                {
                    clp.YtoBreak.Add(y_where_yieldForceIsZero_2);
                }
            }

            List<CurviLinearPolygon> ModifiedCLPols_2 = BreakAtSpecifiedYLocations(CLPols_PlasticModuli, 0, 0, out OutSideMaterialCurve);
            foreach (CurviLinearPolygon clp in ModifiedCLPols_2)
            {
                strresultants.Integrations(clp, false);
                double Area;
                double dist_fromZeroToCentroid;
                if (clp.IsReinforcementAndHandleAsConcLoad)
                {
                    Area = Math.PI * clp.RightSegment.Radius * clp.RightSegment.Radius;
                    dist_fromZeroToCentroid = clp.LeftSegment.ArcCenter.y;
                }
                else
                {
                    Area = clp.Integrations[0, 0];
                    dist_fromZeroToCentroid = clp.Integrations[0, 1] / clp.Integrations[0, 0];
                }
                if (Area == 0) continue; // zero-height piece left at a bar's centre: 0/0 above

                if (clp.Point1.y > y_where_yieldForceIsZero_2 || clp.Point3.y > y_where_yieldForceIsZero_2)
                {
                    double yieldStress = Area * analysisModel.Materials[clp.MaterialIndex].FindYieldStress();
                    sum11 += yieldStress * dist_fromZeroToCentroid;
                    sum22 += yieldStress;
                    sum33 += Area;
                }
                else
                {
                    double yieldStress = Area * analysisModel.Materials[clp.MaterialIndex].FindYieldStress();
                    sum44 += yieldStress * dist_fromZeroToCentroid;
                    sum55 += yieldStress;
                    sum66 += Area;
                }
            }

            y_cp_Mz11 = (sum11) / (sum22);
            y_cp_Mz22 = (sum44) / (sum55);
            Wplz = sum33 * y_cp_Mz11 - sum66 * y_cp_Mz22;
            return new Point(-y_where_yieldForceIsZero_2, y_where_yieldForceIsZero);
        }

        /// <summary>
        /// Compressive minus tensile yield force when the section is split at y. A piece counts
        /// above the line when either end lies above y.
        /// </summary>
        double CalcAxialForceError(double y)
        {

            foreach (CurviLinearPolygon clp in CLPols_PlasticModuli)
            {
                clp.YtoBreak = new List<double>();
                if (y > clp.Point2.y && y < clp.Point3.y)
                {
                    clp.YtoBreak.Add(y);
                }
            }
            // Cuts at the trial line with a zero plane; only geometry matters here.
            List<CurviLinearPolygon> ModifiedCLPols = BreakAtSpecifiedYLocations(CLPols_PlasticModuli, 0, 0, out bool _);

            StressResultants strresultants = new StressResultants();
            strresultants.Materials = analysisModel.Materials;
            strresultants.phi = 0;
            strresultants.e0 = 0;
            double result_for_findingAxisForceZero_compr = 0;
            double result_for_findingAxisForceZero_tensl = 0;
            foreach (CurviLinearPolygon CLPol in ModifiedCLPols)
            {
                strresultants.Integrations(CLPol, false);
                double Area;
                if (CLPol.IsReinforcementAndHandleAsConcLoad)
                {
                    Area = Math.PI * CLPol.RightSegment.Radius * CLPol.RightSegment.Radius;
                }
                else
                {
                    Area = CLPol.Integrations[0, 0];
                }

                if (CLPol.Point1.y > y || CLPol.Point3.y > y)
                {
                    // Yield force of the part above the line.
                    result_for_findingAxisForceZero_compr += Area * analysisModel.Materials[CLPol.MaterialIndex].FindYieldStress();
                }
                else
                {
                    result_for_findingAxisForceZero_tensl += Area * analysisModel.Materials[CLPol.MaterialIndex].FindYieldStress();
                }
            }
            // Zero where the yield forces on the two sides balance, the plastic neutral axis.
            double difference = result_for_findingAxisForceZero_compr - result_for_findingAxisForceZero_tensl;
            return difference;
        }

        /// <summary>
        /// Splits the resultants by the sign of the larger-magnitude end strain of each piece. The
        /// lever arms are moment over force; a side with zero moment gives 0.
        /// </summary>
        void FindForceResultants(List<CurviLinearPolygon> ModifiedCLPols, double phi, double e0, out double Force_C, out double Force_T, out double z_C, out double z_T)
        {
            StressResultants strresultants = new StressResultants();
            strresultants.Materials = analysisModel.Materials;
            strresultants.phi = phi;
            strresultants.e0 = e0;
            double ElasticBehavior_Mzc_cur_pos, ElasticBehavior_Mzc_cur_neg;
            ElasticBehavior_Mzc_cur_neg = 0;
            ElasticBehavior_Mzc_cur_pos = 0;
            double ForceT_cur = 0;
            double ForceC_cur = 0;
            foreach (CurviLinearPolygon CLPol in ModifiedCLPols)
            {
                strresultants.Get_b_values(CLPol);
                strresultants.Integrations(CLPol, false);
                double NxcTj_cur = strresultants.Nx_j(CLPol);
                // My_j is the moment used for the lever arms.
                double MzcTj_cur = strresultants.My_j(CLPol);
                double MzcCj_cur = strresultants.Mz_j(CLPol);
                double z_r, z_l;

                double ftor_z_l = e0 + phi * CLPol.Point1.y;
                double ftor_z_r = e0 + phi * CLPol.Point3.y;


                z_l = ftor_z_l;
                z_r = ftor_z_r;
                bool tension;
                // Sign from the end with the larger strain magnitude. Example: ends -0.001 and
                // 0.003 count as tension.
                if (Math.Abs(z_l) > Math.Abs(z_r))
                {
                    tension = z_l > 0;
                }
                else
                {
                    tension = z_r > 0;
                }
                if (tension == true)
                {
                    ElasticBehavior_Mzc_cur_pos += MzcTj_cur;
                    ForceT_cur = ForceT_cur + NxcTj_cur;
                }
                else
                {
                    ElasticBehavior_Mzc_cur_neg = ElasticBehavior_Mzc_cur_neg + MzcTj_cur;
                    ForceC_cur = ForceC_cur + NxcTj_cur;
                }
            }

            // A side with zero moment gives a zero lever arm instead of dividing.
            if (ElasticBehavior_Mzc_cur_pos == 0)
            {
                z_T = 0;
            }
            else
            {
                z_T = (ElasticBehavior_Mzc_cur_pos) / ForceT_cur;
            }

            if (ElasticBehavior_Mzc_cur_neg == 0)
            {
                z_C = 0;
            }
            else
            {
                z_C = (ElasticBehavior_Mzc_cur_neg) / ForceC_cur;
            }

            Force_C = ForceC_cur;
            Force_T = ForceT_cur;
        }

        /// <summary>
        /// Strength reduction factor for a point on the curve, per code. The controlling strain is
        /// the larger of the strains at the top and bottom bar centres, paired with the yield
        /// strain of that layer. A code with no branch here returns 1.
        /// </summary>
        public double calculate_PhiFactor(double N, double _My, double _Mz, List<CurviLinearPolygon> CLPols, double theta, double phi, double e0, double Mu0, double Mud, double Nuo, double Nuot, double Nub)
        {
            double h, static_d, yMax_conc, yMin_conc, yMax_reinfCenter, yMin_reinfCenter, yMax_reinf, yMin_reinf, YieldStrainLowerReinforcement, YieldStrainUpperReinforcement;
            FindConcreteSectionData(CLPols, out h, out static_d, out yMax_conc, out yMin_conc, out yMax_reinfCenter, out yMin_reinfCenter, out yMax_reinf, out yMin_reinf, out YieldStrainLowerReinforcement, out YieldStrainUpperReinforcement);

            // Strains at the top and bottom bar centres on this plane.
            double eTop = e0 + phi * yMax_reinfCenter;
            double eBottom = e0 + phi * yMin_reinfCenter;
            double minPositiveStrain = Math.Max(eTop, eBottom);


            double MaxTensileStrainReinf;
            // A tie goes to the top layer.
            if (minPositiveStrain == eTop)
            {
                MaxTensileStrainReinf = YieldStrainUpperReinforcement;
            }
            else
            {
                MaxTensileStrainReinf = YieldStrainLowerReinforcement;
            }

            if (analysisModel.RCRegulation.Regulation == ReinforcedConcreteCode.CSA_A233_19)
            {
                return ((ANP_CSA_A233_19)analysisModel.AnalysisParams).phi_m;
            }
            else if (analysisModel.RCRegulation.Regulation == ReinforcedConcreteCode.AASHTO_LRFD_2017 ||
                     analysisModel.RCRegulation.Regulation == ReinforcedConcreteCode.ACI_318_19)
            {
                double multiplierMaxTension = 0;
                double multiplierMaxCompression = 0;
                if (analysisModel.RCRegulation.Regulation == ReinforcedConcreteCode.AASHTO_LRFD_2017)
                {
                    // multiplierMaxTension holds the compression-controlled factor, returned at
                    // strains up to yield; multiplierMaxCompression holds the tension-controlled
                    // factor, returned at 0.005 and beyond.
                    multiplierMaxTension = ((ANP_AASHTO_LRFD_2017)analysisModel.AnalysisParams).phi_CompressionControlled;
                    multiplierMaxCompression = ((ANP_AASHTO_LRFD_2017)analysisModel.AnalysisParams).phi_TensionControlled;
                }
                else if (analysisModel.RCRegulation.Regulation == ReinforcedConcreteCode.ACI_318_19)
                {
                    multiplierMaxTension = ((ANP_ACI_318_05)analysisModel.AnalysisParams).phi_CompressionControlled;
                    multiplierMaxCompression = ((ANP_ACI_318_05)analysisModel.AnalysisParams).phi_TensionControlled;
                }

                // Linear interpolation between the yield strain and 0.005. Example: factors 0.65
                // and 0.9 with yield 0.002 and strain 0.0035 give 0.9 - 0.25 * 0.0015 / 0.003 =
                // 0.775.
                if (minPositiveStrain <= MaxTensileStrainReinf)
                {
                    return multiplierMaxTension;
                }
                if (minPositiveStrain >= 0.005)
                {
                    return multiplierMaxCompression;
                }
                else
                {
                    return multiplierMaxCompression - (multiplierMaxCompression - multiplierMaxTension) * (0.005 - minPositiveStrain) / (0.005 - MaxTensileStrainReinf);
                }
            }
            else if (analysisModel.RCRegulation.Regulation == ReinforcedConcreteCode.AS_3600_18)
            {
                double phiTension = ((ANP_AS_3600_18)analysisModel.AnalysisParams).phi_TensionControlled;
                double phiCompr = ((ANP_AS_3600_18)analysisModel.AnalysisParams).phi_CompressionControlled;


                // Forced zero-strain cut, so the compression resultant and its lever arm can be
                // found.
                FindYLocationsToBreak(CLPols, e0, phi, true);
                bool OutSideMaterialCurve;
                List<CurviLinearPolygon> ModifiedCLPols = BreakAtSpecifiedYLocations(CLPols, e0, phi, out OutSideMaterialCurve);
                FindForceResultants(ModifiedCLPols, phi, e0, out double Force_C, out double Force_T, out double z_C, out double z_T);

                // Essentially zero moment: tensile N gives the tension factor, otherwise the
                // compression factor.
                if (Math.Abs(Math.Sqrt(_My * _My + _Mz * _Mz)) < 0.01)
                {
                    if (N > 0)
                    {
                        return phiTension;
                    }
                    else
                    {
                        return phiCompr;
                    }
                }

                double e_d = 0;
                // e_d stays 0 when there is no compressive resultant.
                if (Force_C < 0)
                {
                    if (phi > 0)
                    {
                        e_d = z_T - yMin_conc;
                    }
                    else
                    {
                        e_d = yMax_conc - z_T;
                    }
                }
                // Level of zero strain, -e0/phi. This divides by phi, so a zero curvature yields an
                // infinite or NaN ratio.
                double a_ = -e0 / phi;
                double num;
                if (phi > 0)
                {
                    num = a_ - yMin_conc;
                }
                else
                {
                    num = yMax_conc - a_;
                }

                // A plane without compression has no compression depth: kuo is 0.
                double gArg = e_d == 0 ? 0 : num / e_d;

                // Near-zero axial force uses the bending factor for the ductility class.
                if (Math.Abs(N) < 0.01)
                {
                    if (((RCC_AS_3600_18)analysisModel.RCRegulation).ReinforcementDuctilityClass == RCC_AS_3600_18.Reinforcement_Ductility_Class.Class_N)
                    {
                        // Class N: 1.24 - 13*g/12 clamped to [0.65, 0.85]. Example: g = 0.3 gives
                        // 0.915, clamped to 0.85. Other classes use 0.65.
                        return Math.Min(Math.Max(1.24 - (13 * gArg / 12), 0.65), 0.85);
                    }
                    else
                    {
                        return 0.65;
                    }
                }
                else if (N > 0)
                {
                    double prop_mult;
                    if (((RCC_AS_3600_18)analysisModel.RCRegulation).ReinforcementDuctilityClass == RCC_AS_3600_18.Reinforcement_Ductility_Class.Class_N)
                    {
                        prop_mult = Math.Min(Math.Max(1.24 - (13 * gArg / 12), 0.65), 0.85);
                    }
                    else
                    {
                        return 0.65;
                    }
                    // Tension: rises linearly from the bending factor toward 0.85 as |N/Nuot|
                    // grows.
                    return prop_mult + (0.85 - prop_mult) * Math.Abs(N / Nuot);
                }
                else
                {
                    double min_mult = 0.65;
                    // Compression at or beyond |Nub| gives 0.65. Below that it moves linearly
                    // toward the bending factor as N falls to zero.
                    if (Math.Abs(N) >= Math.Abs(Nub))
                    {
                        return min_mult;
                    }
                    else
                    {
                        double max_mult;
                        if (((RCC_AS_3600_18)analysisModel.RCRegulation).ReinforcementDuctilityClass == RCC_AS_3600_18.Reinforcement_Ductility_Class.Class_N)
                        {
                            max_mult = Math.Min(Math.Max(1.24 - (13 * gArg / 12), 0.65), 0.85);
                        }
                        else
                        {
                            max_mult = 0.65;
                        }
                        // Example: Nub -3000, N -1500 and a bending factor of 0.85 give 0.65 + 0.2
                        // * 0.5 = 0.75.
                        return min_mult + (max_mult - min_mult) * (1 - Math.Abs(N / Nub));
                    }
                }

            }
            else if (analysisModel.RCRegulation.Regulation == ReinforcedConcreteCode.UBC97)
            {
                ANP_UBC97 anp = ((ANP_UBC97)analysisModel.AnalysisParams);
                // UBC picks the factor by the sign of the axial force and whether any moment is
                // present.
                if (Math.Abs(N) < 0.01)
                {
                    return anp.phi_Flexure;
                }
                else
                {
                    double MFinal = Math.Sqrt(_My * _My + _Mz * _Mz);
                    if (N > 0)
                    {
                        if (Math.Abs(MFinal) < 0.01)
                        {
                            return anp.phi_AxialTension;
                        }
                        else
                        {
                            return anp.phi_AxialTensionAndFlexure;
                        }
                    }
                    else
                    {
                        return anp.phi_AxialCompression_Or_AxialCompressionAndFlexure;
                    }
                }
            }
            else if (analysisModel.RCRegulation.Regulation == ReinforcedConcreteCode.NZS_3101_2006)
            {
                ANP_NZS_3101_06 anp = ((ANP_NZS_3101_06)analysisModel.AnalysisParams);
                // NZS uses the compression factor for negative axial force, and the bending factor
                // otherwise.
                if (N < 0)
                {
                    return anp.phi_Compression;
                }
                else
                {
                    return anp.phi_Bending;
                }
            }

            return 1;
        }

        /// <summary>
        /// Reference values for the factor calculation: squash load Nuo (uniform axial strain),
        /// tension capacity Nuot (uniform tensile limit), balanced load Nub, pure bending moment
        /// Muo, and moment Mud at a neutral-axis depth capped at 0.4 of e_d.
        /// </summary>
        void calculate_Muo_Mud_AS3600(List<CurviLinearPolygon> CLPols, double theta, double ecu, out double Muo, out double Mud, out double Nuo, out double Nuot, out double Nub)
        {
            //h: height of section perpendicular to the neutral axis
            //d: static depth, measured from the extreme compression fiber to the centroid of the lower most layer of tension steel
            double h, static_d, yMax_conc, yMin_conc, yMax_reinfCenter, yMin_reinfCenter, yMax_reinf, yMin_reinf, YieldStrainLowerReinforcement, YieldStrainUpperReinforcement;
            FindConcreteSectionData(CLPols, out h, out static_d, out yMax_conc, out yMin_conc, out yMax_reinfCenter, out yMin_reinfCenter, out yMax_reinf, out yMin_reinf, out YieldStrainLowerReinforcement, out YieldStrainUpperReinforcement);
            double MaxCompressiveStrainConcBending, MaxCompressiveStrainConcAxial;
            getConcreteStrainValues(out MaxCompressiveStrainConcBending, out MaxCompressiveStrainConcAxial);
            double MaxTensileStrainReinf = GetTensile_esu_fromAllReinf(CLPols);

            double _N, _My, _Mz, _e0, NconcReinf;
            // Uniform compressive strain with no rotation, in the local frame: the squash load.
            findForces(CLPols, 0, MaxCompressiveStrainConcAxial, 0, false, out _N, out _My, out _Mz, out NconcReinf);
            Nuo = _N;


            // Uniform tensile strain at the bar limit: the tension capacity.
            findForces(CLPols, 0, MaxTensileStrainReinf, 0, false, out _N, out _My, out _Mz, out NconcReinf);
            Nuot = _N;


            // Neutral-axis depth from the top fibre at which the top concrete reaches its bending
            // limit while the upper bars reach their yield strain. It follows similar triangles
            // over static_d.
            double EC_conc = -MaxCompressiveStrainConcBending / (-MaxCompressiveStrainConcBending + YieldStrainUpperReinforcement) * static_d;
            // Plane through the top fibre at ecu and zero strain at depth EC_conc.
            getNeutralAxis(yMax_conc, MaxCompressiveStrainConcBending, yMax_conc - EC_conc, 0, out double e0EC_conc, out double phiEC_conc);
            findForces(CLPols, 0, e0EC_conc, phiEC_conc, false, out _N, out _My, out _Mz, out NconcReinf);
            Nub = _N;

            double r = 0;
            __BrentRootFinder brt_r = new __BrentRootFinder();
            // Target axial force r = 0 before the call, so r is found where the section carries
            // zero axial force, i.e. pure bending.
            brt_r.zbrent(diffN, 1, 6, out r, r, CLPols, h, static_d, yMax_conc, yMin_conc, yMax_reinf, yMin_reinf, YieldStrainLowerReinforcement, theta, MaxTensileStrainReinf, MaxCompressiveStrainConcBending, MaxCompressiveStrainConcAxial);
            double _phi;
            // Local frame (resultForcesInGlobalSystem false), so _My is the moment about the
            // rotated axis.
            NeutralAxisLocations(CLPols, h, static_d, yMax_conc, yMin_conc, yMax_reinf, yMin_reinf, theta, r, MaxTensileStrainReinf, MaxCompressiveStrainConcBending, MaxCompressiveStrainConcAxial,
             YieldStrainLowerReinforcement, false, out _N, out _My, out _Mz, out _e0, out _phi, out NconcReinf);

            //Finding Muo
            FindYLocationsToBreak(CLPols, _e0, _phi, true);
            bool OutSideMaterialCurve;
            List<CurviLinearPolygon> ModifiedCLPols = BreakAtSpecifiedYLocations(CLPols, _e0, _phi, out OutSideMaterialCurve);
            FindForceResultants(ModifiedCLPols, _phi, _e0, out double Force_C, out double Force_T, out double z_C, out double z_T);

            double e_d = 0;
            if (Force_C < 0)
            {
                if (_phi > 0)
                {
                    e_d = z_T - yMin_conc;
                }
                else
                {
                    e_d = yMax_conc - z_T;
                }
            }
            double a_ = -_e0 / _phi;
            double num;
            if (_phi > 0)
            {
                num = a_ - yMin_conc;
            }
            else
            {
                num = yMax_conc - a_;
            }

            double gArg = num / e_d;

            // Moment at zero axial force.
            Muo = _My;

            // gArg becomes min(g, 0.4) times e_d, a depth. The plane for Mud then keeps the
            // extreme strain at ecu at the chosen fibre and puts zero strain that depth away.
            gArg = Math.Min(gArg, 0.4) * (e_d);
            double e0Ec, phie0Ec;
            if (_phi > 0)
            {
                getNeutralAxis(yMin_conc, ecu, yMin_conc + gArg, 0, out e0Ec, out phie0Ec);  //Case of minimum second rotation, however max compression was the same
            }
            else
            {
                getNeutralAxis(yMax_conc, ecu, yMax_conc - gArg, 0, out e0Ec, out phie0Ec);  //Case of minimum second rotation, however max compression was the same
            }
            findForces(CLPols, theta, e0Ec, phie0Ec, false, out _N, out _My, out _Mz, out NconcReinf);
            // Moment for the capped compression depth.
            Mud = _My;
        }

        /// <summary>
        /// Equal-area bilinear fit. The second branch has the given slope and ends at the last
        /// curve point; the first branch starts at the origin. Brent finds the corner x in [0, last
        /// x] where the signed areas between curve and fit cancel. The curve is handed over through
        /// the fields xs, ys and secondBranchSlope.
        /// </summary>
        private bool BilinearizeCurve(List<double> _xs, List<double> _ys, double _secondBranchSlope, out Point P)
        {
            P = null;
            // Empty input gives no fit.
            if (_xs.Count == 0 || _ys.Count == 0)
            {
                return false;
            }
            // Kept in fields because findAreaDifference, the root function, takes only x.
            xs = _xs;
            ys = _ys;
            secondBranchSlope = _secondBranchSlope;

            BrentRootFinder brt = new BrentRootFinder();
            double xx;
            double estimatedX = _xs[_xs.Count - 1];
            double estimatedY = _ys[_ys.Count - 1];
            // Brent looks on [0, last x] for the corner where the signed areas cancel.
            if (brt.zbrent(findAreaDifference, 0, estimatedX, out xx))
            {
                // Example: last point (0.02, 500), slope 2000 and corner x 0.005 give y = 500 -
                // 0.015 * 2000 = 470.
                double yy = estimatedY - (estimatedX - xx) * secondBranchSlope;
                P = new Point(xx, yy);
                return true;
            }
            return false;
        }

        List<double> xs = new List<double>();
        List<double> ys = new List<double>();
        double secondBranchSlope;

        /// <summary>
        /// Signed area between the curve and the two-line fit with its corner at x. Crossing points
        /// are inserted into the curve, and each closed region is added with a positive sign when
        /// the curve lies above the fit.
        /// </summary>
        double findAreaDifference(double x)
        {
            double xN = xs[xs.Count - 1];
            double yN = ys[ys.Count - 1];

            List<double> _xs = new List<double>(xs);
            List<double> _ys = new List<double>(ys);

            double wholeArea = 0;
            // Height of the corner on the second branch line through the last point.
            double yNew = yN - (xN - x) * secondBranchSlope;

            List<Point> interSec = new List<Point>();
            Segment l1 = new Segment(new Point(0, 0), new Point(x, yNew), SegmentType.Straight, null);
            Segment l2 = new Segment(new Point(x, yNew), new Point(xN, yN), SegmentType.Straight, null);
            List<int> _indices = new List<int>();
            List<Point> InsertedPoints = new List<Point>();
            int insertedPoints = 0;
            // Each curve segment is tested against the first line, and only if that finds nothing,
            // against the second.
            for (int i = 2; i <= _xs.Count; i++)
            {
                Point p1 = new Point(_xs[i - 2], _ys[i - 2]);
                Point p2 = new Point(_xs[i - 1], _ys[i - 1]);
                Segment seg = new Segment(p1, p2, SegmentType.Straight, null);
                Point pp1;
                Point pp2;
                bool insideLine;
                bool onEdge;
                Tools.SegmentLineIntersection(seg, l1, out pp1, out pp2, out insideLine, true, true, false, out onEdge);
                if (pp1 != null)
                {
                    // The insert index counts earlier insertions, so each crossing lands in the
                    // right place.
                    _indices.Add(i - 1 + insertedPoints);
                    insertedPoints = insertedPoints + 1;
                    InsertedPoints.Add(pp1.Clone());
                }
                else
                {
                    Tools.SegmentLineIntersection(seg, l2, out pp1, out pp2, out insideLine, true, true, false, out onEdge);
                    if (pp1 != null)
                    {
                        _indices.Add(i - 1 + insertedPoints);
                        insertedPoints = insertedPoints + 1;
                        InsertedPoints.Add(pp1.Clone());
                    }
                }
            }

            int count = 0;
            foreach (int index1 in _indices)
            {
                _xs.Insert(index1, InsertedPoints[count].x);
                _ys.Insert(index1, InsertedPoints[count].y);
                count++;
            }

            // At x equal to the last point there is one straight line, so the result is the
            // trapezoid area under the curve minus the triangle under that line.
            if (x == xs[xs.Count - 1])
            {
                double area1 = 0;
                for (int i = 1; i <= xs.Count - 1; i++)
                {
                    double Base = xs[i] - xs[i - 1];
                    double y2 = ys[i];
                    double y1 = ys[i - 1];
                    double thisArea = ((y2 + y1) * Base) / 2;
                    area1 = area1 + thisArea;
                }
                double area2 = (xs[xs.Count - 1]) * (ys[ys.Count - 1]) / 2;
                return area1 - area2;
            }
            else
            {
                // Each pair of consecutive crossings bounds one closed region.
                for (int i = 2; i <= _indices.Count; i++)
                {
                    int index_start = _indices[i - 2];
                    int index_end = _indices[i - 1];

                    Polygon pol = new Polygon();
                    pol.MaterialIndexProperty = 0;
                    pol.Type = PolygonType.Normal;
                    for (int j = index_start + 1; j <= index_end; j++)
                    {
                        Point p1 = new Point(_xs[j - 1], _ys[j - 1]);
                        Point p2 = new Point(_xs[j], _ys[j]);
                        Segment s = new Segment(p1, p2, SegmentType.Straight, null);
                        pol.Segments.Add(s);
                    }
                    if (index_start != index_end)
                    {
                        Point p = new Point(_xs[index_end], _ys[index_end]);
                        // A region spanning the corner x gets the corner as an extra vertex.
                        if ((pol.Segments[0].P1.x <= x) && (pol.Segments[pol.Segments.Count - 1].P2.x >= x))
                        {
                            Point _p = new Point(x, yNew);
                            Segment _s = new Segment(p.Clone(), _p, SegmentType.Straight, null);
                            pol.Segments.Add(_s);
                            p = _p.Clone();
                        }

                        Point _p2 = new Point(_xs[index_start], _ys[index_start]);
                        Segment _s2 = new Segment(p, _p2, SegmentType.Straight, null);
                        pol.Segments.Add(_s2);





                        // The middle vertex decides whether the curve lies above or below the fit
                        // there.
                        int indexmid = (index_start + index_end) / 2;
                        Point mid = new Point(_xs[indexmid], _ys[indexmid]); ;
                        bool positive;
                        if (mid.x <= x)
                        {
                            // yNew/x * mid.x is the first line's height at the middle vertex.
                            if (yNew / x * mid.x < _ys[indexmid])
                            {
                                positive = true;
                            }
                            else
                            {
                                positive = false;
                            }
                        }
                        else
                        {
                            double m1 = (secondBranchSlope);
                            double m0 = yN - m1 * xN;
                            if (m1 * mid.x + m0 < _ys[indexmid])
                            {
                                positive = true;
                            }
                            else
                            {
                                positive = false;
                            }
                        }

                        // The region's area with the sign set by whether the curve lies above the
                        // fit.
                        double area = Tools.PolygonArea(pol.GetPoints);
                        if (positive)
                        {
                            wholeArea += Math.Abs(area);
                        }
                        else
                        {
                            wholeArea += -1 * (Math.Abs(area));
                        }
                    }
                }

            }

            return wholeArea;
        }

        /// <summary>
        /// Equality within GeometricParameters.ZeroDist. The constant hash code forces Distinct to
        /// compare every pair, which tolerant equality needs.
        /// </summary>
        private class DoubleComparer : IEqualityComparer<double>
        {
            bool IEqualityComparer<double>.Equals(double p1, double p2)
            {
                return Math.Abs(p1 - p2) < GeometricParameters.ZeroDist;
            }

            int IEqualityComparer<double>.GetHashCode(double p)
            {
                return 0;
            }
        }
    }
}
