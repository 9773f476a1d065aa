using Geometry;
using GeneralTools;
using Results;
using Parameters;
using System;
using System.Diagnostics;

namespace SectionAnalysis
{
    /// <summary>
    /// For one load case, Design sizes the reinforcement scale so that utilization reaches the
    /// limit and then picks catalogue bars. Check evaluates the reinforcement as it is. Both share
    /// per-call state in the fields below, so an instance should not be used concurrently.
    /// </summary>
    public class ReinforcementDesign
    {
        #region Fields
        public SortableBindingList<ReinforcementRebar> ReinforcementRebars; 
        /// <summary>
        /// Model used fo solving the problem
        /// </summary>
        public AnalysisModel analysisModel = new AnalysisModel();
        public double minReinfRatio = 0.001;
        public double maxReinfRatio = 0.04;

        // Sollicitations
        double Ned; // Positive for structtural tension and negative for structural compression
        double Myed;
        double Mzed;

        // Internal fields
        Solver solver;
        AnalysisModel currentAnalysisModel;
        AnalysisModel initAnalysisModel; //Reinforcements initially set to zero. This is updated only at the first function evaluation at each loadcase
        double _e0;
        double _phi;
        double _theta;
        double My_inter;
        double Mz_inter;
        bool outside_axial_force_limits = false;
        #endregion
        /// <summary>
        /// The Interaction(double delta) function receives the parameter "delta" of a certain section whose reinforcement area will be enlarged.
            /// 
            /// The function calcultes the utilization ratio of the analyzed section in the plane, for moments My and Mz.
            /// 
            /// The functions does not always exist. For instance, if the reinforcement area is quite small for large axial forces or moments, there will be no response. In such cases, 15 is returned.
            /// 
            /// (Myed,Mz,ed) is the point of analyzed internal force.
            /// 
            /// (e0,phi) is the point of the cross-section where a moment Myed occurs.
            /// 
            /// (My_inter,Mz_inter) is a point of the given axial-moment plane, that intersects the line which connects (Myed,Mz,ed) and (ezero,phi) .
        /// </summary>
        /// <param name="delta"></param>
        /// <returns></returns>
        private double Interaction(double delta)
        {
            // With near-zero demand there is no direction to intersect, so utilization is taken as
            // 0. In that case _e0, _phi and _theta keep whatever values the previous call left in
            // them.
            if (Math.Sqrt(Myed * Myed + Mzed * Mzed + Ned * Ned) <= 1e-3)
            {
                outside_axial_force_limits = false;
                return 0;//There's no interaction in reality
            }
            My_inter = 0;
            Mz_inter = 0;
            // Reset to true on every evaluation. It is cleared only if the ray from the curve
            // centre actually hits a segment of the interaction curve.
            outside_axial_force_limits = true;

            this.currentAnalysisModel.Polygons = this.solver.FindPolygonsAfterReinfScale(delta, this.initAnalysisModel.Polygons);
            solver._analysisModel = currentAnalysisModel;
            var curve = this.solver.Interaction_RCcodeBased_MM(Ned);
            double Mz_acumulated = 0.0;
            double My_acumulated = 0.0;
            // Averaging the curve vertices gives an approximate centre for the ray. Note that
            // Mz_curNod reads My_values and My_curNod reads Mz_values.
            for (int i = 1; i <= curve.My_values.Count; i++)
            {
                var Mz_curNod = curve.My_values[i - 1];
                var My_curNod = curve.Mz_values[i - 1];

                Mz_acumulated = Mz_acumulated + Mz_curNod;
                My_acumulated = My_acumulated + My_curNod;
            }

            var Mz0 = Mz_acumulated / curve.My_values.Count;
            var My0 = My_acumulated / curve.Mz_values.Count;

            var ratio = 15.0;

            // We will verify intersection of the line with each segment of the M-N curve
            // This is a line connecting (Myed,Mz,ed) to the centre of the interaction curve:
            Segment LinhaPorOrigem = new Segment(new Point(Mz0, My0), new Point(Myed, Mzed), SegmentType.Straight);
            // Runs from iPoint 2 to Count+1 so that the last pass closes the polygon from the last
            // vertex back to vertex 0.
            for (int iPoint = 2; iPoint <= curve.My_values.Count + 1; iPoint++)
            {
                Segment SecaoMN;

                double e0_i, e0_iPlus1;
                double phi_i, phi_iPlus1;
                double theta_i, theta_iPlus1;

                if (iPoint == curve.My_values.Count + 1)
                {
                    SecaoMN = new Segment(new Point(curve.My_values[iPoint - 2], curve.Mz_values[iPoint - 2]), new Point(curve.My_values[0], curve.Mz_values[0]), SegmentType.Straight);

                    e0_i = curve.e0s[iPoint - 2];
                    phi_i = curve.phis[iPoint - 2];
                    theta_i = curve.thetas[iPoint - 2];
                    e0_iPlus1 = curve.e0s[0];
                    phi_iPlus1 = curve.phis[0];
                    theta_iPlus1 = curve.thetas[0];
                }
                else
                {
                    SecaoMN = new Segment(new Point(curve.My_values[iPoint - 2], curve.Mz_values[iPoint - 2]), new Point(curve.My_values[iPoint - 1], curve.Mz_values[iPoint - 1]), SegmentType.Straight);

                    e0_i = curve.e0s[iPoint - 2];
                    phi_i = curve.phis[iPoint - 2];
                    theta_i = curve.thetas[iPoint - 2];
                    e0_iPlus1 = curve.e0s[iPoint - 1];
                    phi_iPlus1 = curve.phis[iPoint - 1];
                    theta_iPlus1 = curve.thetas[iPoint - 1];
                }

                Point intersection1, intersection2;
                bool flat1, flat2;
                if (Tools.SegmentLineIntersection(LinhaPorOrigem, SecaoMN, out intersection1, out intersection2, out flat1, false, false, false, out flat2))
                {
                    if (intersection1 != null)
                    {
                        outside_axial_force_limits = false;

                        var dx_aim = Myed - Mz0;
                        var dy_aim = Mzed - My0;

                        var dx_current = intersection1.x - Mz0;
                        var dy_current = intersection1.y - My0;

                        // Both signs must agree, so only the intersection on the same side of the
                        // centre as the demand point is accepted. Without this test the opposite
                        // crossing would be taken.
                        if (dx_aim * dx_current >= 0 && dy_aim * dy_current >= 0)
                        {
                            if (SecaoMN.PointOnSegment(intersection1))
                            {
                                double L_M0_Mcurrent = Math.Sqrt(Math.Pow(Mz0 - Myed, 2) + Math.Pow(My0 - Mzed, 2));
                                double L_M0_Mintersec = Math.Sqrt(Math.Pow(Mz0 - intersection1.x, 2) + Math.Pow(My0 - intersection1.y, 2));
                                // Utilization is distance(centre, demand) divided by
                                // distance(centre, boundary). Example: 30 against 40 gives 0.75.
                                // If several segments qualify, the last one visited wins.
                                ratio = L_M0_Mcurrent / L_M0_Mintersec;

                                // Interpolate values of e0 and phi using the ratio above calculated
                                // We will find what is the ratio of the intersection ponto that is effectvely over the section, both for e0 and phi
                                double L_Mi_Mintersec = Tools.DistanceBetweenPoints(SecaoMN.P1, SecaoMN.P2);
                                // Linear weights along the segment: at P1, rho1 = 1 and rho2 = 0.
                                // _e0, _phi and _theta are interpolated the same way, so they
                                // describe the strain plane at the boundary point.
                                double rho1 = 1.0 - Tools.DistanceBetweenPoints(SecaoMN.P1, intersection1) / L_Mi_Mintersec;
                                double rho2 = 1.0 - Tools.DistanceBetweenPoints(SecaoMN.P2, intersection1) / L_Mi_Mintersec;

                                this._e0 = rho1 * e0_i + rho2 * e0_iPlus1;
                                this._phi = rho1 * phi_i + rho2 * phi_iPlus1;
                                this._theta = rho1 * theta_i + rho2 * theta_iPlus1;

                                this.My_inter = intersection1.x;
                                this.Mz_inter = intersection1.y;
                            }
                        }
                    }
                }
            }

            // A zero distance to the boundary gives Infinity. That is clamped to the same 15 used
            // when no intersection is found, so the Brent search still gets a finite value.
            if (double.IsInfinity(ratio))
            {
                return 15.0;
            }
            return ratio;// Intecept doesn't always exist
        }
        /// <summary>
        /// 
        /// The functionToSolve(double delta) function calls the "Interaction(double delta)" function that receives the area of a reinforcement in a section under analysis. It returns the discrepancy to the maximum utilization. If utilization is lower than the maximum the result will be negative.
            /// </summary>
            /// <param name="delta"></param>
            /// <returns></returns>
        private double functionToSolve(double delta)
        {
            // A root of this function is a reinforcement scale at which utilization equals the
            // limit exactly. The result is negative when utilization is below the limit.
            return Interaction(delta) - this.initAnalysisModel.CalculationParams.UtilizationLimit_RCDesign;
        }
        #region Methods
        public ReinforcementDesignResultsForLoadCase Design(LoadCaseNMM lCase)
        {
            Stopwatch s = new Stopwatch();
            s.Start();
            // Inicializa o resultado
            ReinforcementDesignResultsForLoadCase ans = new ReinforcementDesignResultsForLoadCase(lCase.Name);

            // Inicializa
            this.solver = new Solver();
            this.initAnalysisModel = (AnalysisModel)this.analysisModel.Clone();
            this.initAnalysisModel.Polygons = this.solver.FindInitialPolygonsForRCDesign(this.analysisModel.Polygons);

            #region Limites de área de armadura baseados nas taxas mínima e máxima
            double Sreinf, S_newRebars;
            this.solver.FindReinfArea(this.initAnalysisModel, out Sreinf, out S_newRebars);
            double concArea;
            double minRatioRefScaleFactor;
            // Minimum content of reinforcements
            {
                concArea = this.solver.FindConcreteArea(initAnalysisModel);
                double scalingFactor = 0;
                // Solves minRatio·Ac = Sreinf + δ²·S_newRebars for δ. The square root means areas
                // scale with δ². A result of 0 or below keeps δ = 0. Division by zero occurs if
                // S_newRebars is 0.
                double OperationResult = (minReinfRatio * concArea - Sreinf) / S_newRebars;
                if (OperationResult > 0)
                {
                    scalingFactor = Math.Sqrt(OperationResult);
                }
                minRatioRefScaleFactor = scalingFactor;
            }

            // Maximum content of reinforcements
            double maxRatioRefScaleFactor;
            {
                double scalingFactor = 0;
                double OperationResult = (maxReinfRatio * concArea - Sreinf) / S_newRebars;
                if (OperationResult > 0)
                {
                    scalingFactor = Math.Sqrt(OperationResult);
                }

                maxRatioRefScaleFactor = scalingFactor;
            }
            #endregion

            // Aleady define the loadcase-specific sollicitations
            Ned = lCase.N;
            Myed = lCase._My;
            Mzed = lCase.Mz;

            #region Ajusta a área da armadura para dar utilização definida pelo usuário
            this.currentAnalysisModel = (AnalysisModel)this.initAnalysisModel.Clone();
            this.solver.analysisModel = this.currentAnalysisModel;

            BrentRootFinder solverBrent = new BrentRootFinder();

            ans.adequate = true;//It is, for now...
            double delta_solution;
            // Uses the non-short-circuit |, so functionToSolve(0) is always evaluated too. That
            // call overwrites the fields filled by Interaction, and the code below re-runs
            // functionToSolve for that reason. This branch is also taken when the bare section is
            // already within the limit, even if zbrent found no root.
            if (solverBrent.zbrent(this.functionToSolve, 0, maxRatioRefScaleFactor, out delta_solution) | functionToSolve(0.0) < 0)
            {
                if (delta_solution < minRatioRefScaleFactor)
                {
                    // The minimum reinforcement satisfies the applied loadcase
                    this.currentAnalysisModel.Polygons = this.solver.FindPolygonsAfterReinfScale(delta_solution, this.initAnalysisModel.Polygons);
                    
                    double Sr, Sr_d;
                    this.solver.FindReinfArea(this.currentAnalysisModel, out Sr, out Sr_d);

                    ans.reinforcementRatioNeeded = (Sr + Sr_d) / concArea;
                    ans.MinimumReinforcementRatioIsEnough = true;

                    // Uses the minimum reinforcement ratio, since this is what will be reported in the results database afterwards
                    delta_solution = minRatioRefScaleFactor;
                    this.currentAnalysisModel.Polygons = this.solver.FindPolygonsAfterReinfScale(delta_solution, this.initAnalysisModel.Polygons);
                    this.solver.FindReinfArea(this.currentAnalysisModel, out Sr, out Sr_d);

                    ans.reinforcementRatioNeededConsideringMinReinfRatio = (Sr + Sr_d) / concArea;

                    // Re-evaluating at the final scale refreshes _e0, _phi and _theta, which the
                    // neutral-axis calculation below reads.
                    functionToSolve(minRatioRefScaleFactor); // Call Interation() to populate the variables x, xd, tension and compression( x=0) with the rectified values
                    double lx, ly;
                    var cLP = this.solver.PreproccessingOfCrossSection(false, this._theta, out lx, out ly);

                    double _Xc, _Xt, _MaxValue_X, _MinValue_X;
                    double _XcCy, _XcCz, _XtCy, _XtCz;
                    this.solver.FindConcreteSectionData(cLP, out _Xc, out _Xt, out _MaxValue_X, out _MinValue_X, out _XcCy, out _XtCy, out _XcCz, out _XtCz, out _, out _);

                    // This is the position where e0 + phi·y = 0, the zero-strain line. If phi is 0
                    // it becomes ±Infinity, and the UnderTension/UnderCompression flags then pick
                    // it up.
                    var curvature_of_par = -this._e0 / this._phi;

                    //http://limitstate.com/blog/reinforced-concrete-design-to-ec2-analysis-to-section-to-design
                    double d_height;// The distance between the extreme concrete compression fibre and the centroid of the steel tensile reinforcement
                    // The sign of phi decides which face is in compression, and therefore which
                    // extreme fibre x and d are measured from.
                    if (this._phi > 0)
                    {
                        d_height = _XcCy - _MinValue_X;
                        ans.x = curvature_of_par - _MinValue_X;
                    }
                    else
                    {
                        d_height = _MaxValue_X - _XtCy;
                        ans.x = _MaxValue_X - curvature_of_par;
                    }

                    ans.UnderTension = (ans.x <= 0);
                    ans.UnderCompression = (ans.x >= _Xc);
                    if (!ans.UnderTension && !ans.UnderCompression)
                    {
                        ans.x_d = ans.x / d_height;
                    }
                }
                else
                {
                    // The necesasry reinforcement goes beyond the minimum
                    this.currentAnalysisModel.Polygons = this.solver.FindPolygonsAfterReinfScale(delta_solution, this.initAnalysisModel.Polygons);
                    double Sr, Sr_d;
                    this.solver.FindReinfArea(this.currentAnalysisModel, out Sr, out Sr_d);

                    ans.reinforcementRatioNeededConsideringMinReinfRatio = (Sr + Sr_d) / concArea;

                    ans.reinforcementRatioNeeded = ans.reinforcementRatioNeededConsideringMinReinfRatio;

                    functionToSolve(delta_solution); // Call Interation() to populate the variables x, xd, tension and compression( x=0) with the rectified values
                    double lx, ly;
                    var cLP = this.solver.PreproccessingOfCrossSection(false, this._theta, out lx, out ly);

                    double _Xc, _Xt, _MaxValue_X, _MinValue_X;
                    double _XcCy, _XcCz, _XtCy, _XtCz;
                    this.solver.FindConcreteSectionData(cLP, out _Xc, out _Xt, out _MaxValue_X, out _MinValue_X, out _XcCy, out _XtCy, out _XcCz, out _XtCz, out _, out _);

                    var curvature_of_par = -this._e0 / this._phi;

                    //http://limitstate.com/blog/reinforced-concrete-design-to-ec2-analysis-to-section-to-design
                    double d_height;// The distance between the extreme concrete compression fibre and the centroid of the steel tensile reinforcement
                    if (this._phi > 0)
                    {
                        d_height = _XcCy - _MinValue_X;
                        ans.x = curvature_of_par - _MinValue_X;
                    }
                    else
                    {
                        d_height = _MaxValue_X - _XtCy;
                        ans.x = _MaxValue_X - curvature_of_par;
                    }

                    ans.UnderTension = (ans.x <= 0);
                    ans.UnderCompression = (ans.x >= _Xc);
                    if (!ans.UnderTension && !ans.UnderCompression)
                    {
                        ans.x_d = ans.x / d_height;
                    }
                }

                // Save the reinforcement bars to generate the report
                double placedReinfArea = 0;
                int reinforcementIndex = 0;
                foreach (var polygon in this.currentAnalysisModel.Polygons)
                {
                    if (polygon.IsReinforcement)
                    {
                        #region Place reinforcement
                        double radius = polygon.Segments[0].Radius;
                        double correspRebarArea = Math.PI * radius * radius;
                        ans.NeededReinforcementAreas.Add(correspRebarArea);

                        int rebarIndex = 0;
                        // This takes the first catalogue bar whose area is at least the required
                        // area, so the catalogue must be sorted by ascending diameter for this to
                        // be the smallest adequate bar.
                        foreach (ReinforcementRebar rebar in this.ReinforcementRebars)
                        {
                            double curRebarArea = rebar.Diameter * rebar.Diameter * Math.PI / 4.0;

                            if (Math.Abs(curRebarArea - correspRebarArea) <= 1e-16 || curRebarArea >= correspRebarArea)
                            {
                                ans.PlacedReinforcements.Add(rebar.Clone());
                                placedReinfArea += curRebarArea;
                                break;
                            }
                            else if (rebarIndex == this.ReinforcementRebars.Count - 1)
                            {
                                // Problem here: there is no bar that is capable of placing the area of reinforcement reported. Report problem
                                ans.ReinforcementsWithProblem.Add(reinforcementIndex);
                                ans.PlacedReinforcements.Add(rebar.Clone());//Place the biggest bar, as a measure
                                placedReinfArea += curRebarArea;
                                ans.adequate = false;// We have a problem - we have a bar that is not reported into the list of available bars
                            }
                            rebarIndex++;
                        }

                        reinforcementIndex++;
                        #endregion
                    }
                }

                // Calculate final reinforcement rations
                ans.reinforcementRatioPlaced = placedReinfArea / concArea;
                if (ans.reinforcementRatioPlaced > maxReinfRatio)
                {
                    // The algorithm ensured that the maximum reinforcement was not exceeded. But the addition of rebars only allows for stepwise additions of reinforcement.After all, the reinforcement rebars are finite in size. The reinforcement ratio eventually placed can be above the maximum accepted ratio, and we will inform the user when we see this situation
                    ans.PlacedReinforcementExceedsMaximumRatio = true;
                    ans.adequate = false;
                }
            }
            else
            {
                // True is not returned when the maximum Brent function evaluation is met w/o finding solution, or when no change in sign occurs
                if (functionToSolve(maxRatioRefScaleFactor) > 0)
                {
                    ans.MaximumReinforcementRatioIsNotEnough = true;
                    ans.adequate = false;
                }
            }
            #endregion

            s.Stop();
            return ans;
        }

        #region Solver
        /// <summary>
        /// Method to check if a reinforcement area can resist a set of demands N, My and Mz.
        /// </summary>
        /// <param name="lCase"> Load case under analysis. This specified the values of axial force N, My and Mz being currently analyzed in the cross-section.</param>
        public ReinforcementCheckResultsForLC Check(LoadCaseNMM lCase, out double RatioPlaced)
        {
            // Inicializa o resultado
            ReinforcementCheckResultsForLC ans = new ReinforcementCheckResultsForLC(lCase.Name);

            // Inicializa
            this.solver = new Solver();
            this.initAnalysisModel = (AnalysisModel)this.analysisModel.Clone();

            #region Limites de área de armadura baseados nas taxas mínima e máxima
            double Sreinf,S_newRebars;
            this.solver.FindReinfArea(this.initAnalysisModel, out Sreinf,out S_newRebars);
            double concArea = this.solver.FindConcreteArea(initAnalysisModel);
            #endregion

            // Aleady define the loadcase-specific sollicitations
            Ned = lCase.N;
            Myed = lCase._My;
            Mzed = lCase.Mz;

            #region Ajusta a área da armadura para dar utilização definida pelo usuário
            this.currentAnalysisModel = (AnalysisModel)this.initAnalysisModel.Clone();
            this.solver.analysisModel = this.currentAnalysisModel;
            RatioPlaced = (Sreinf+S_newRebars) / concArea;
            // A scale of 1.0 is meant to keep the reinforcement as given. Unlike Design,
            // initAnalysisModel.Polygons are used unchanged here.
            ans.Ratio = Interaction(1.0);
            if (outside_axial_force_limits)
            {
                ans.adequate = false;
                ans.outside_axial_force_limits=true;
            }
            else {
                ans.adequate = ans.Ratio <= this.initAnalysisModel.CalculationParams.UtilizationLimit_RCDesign;
                ans.outside_axial_force_limits = false;
            }

            double lx, ly;
            var cLP = this.solver.PreproccessingOfCrossSection(false, this._theta, out lx, out ly);

            double _Xc, _Xt, _MaxValue_X, _MinValue_X;
            double _XcCy, _XcCz, _XtCy, _XtCz;
            this.solver.FindConcreteSectionData(cLP, out _Xc, out _Xt, out _MaxValue_X, out _MinValue_X, out _XcCy, out _XtCy, out _XcCz, out _XtCz, out _, out _);

            // Depends on _e0, _phi and _theta from the Interaction call above. If no intersection
            // was found, these fields keep values from an earlier call or their defaults.
            var curvature_of_par = -this._e0 / this._phi;

            //http://limitstate.com/blog/reinforced-concrete-design-to-ec2-analysis-to-section-to-design
            double d_height;// The distance between the extreme concrete compression fibre and the centroid of the steel tensile reinforcement
            if (this._phi > 0)
            {
                d_height = _XcCy - _MinValue_X;
                ans.x = curvature_of_par - _MinValue_X;
            }
            else
            {
                d_height = _MaxValue_X - _XtCy;
                ans.x = _MaxValue_X - curvature_of_par;
            }

            ans.UnderTension = (ans.x <= 0);
            ans.UnderCompression = (ans.x >= _Xc);
            if (!ans.UnderTension && !ans.UnderCompression)
            {
                ans.x_d = ans.x / d_height;
            }
            #endregion

            return ans;
        }
        #endregion
        #endregion
    }
}
