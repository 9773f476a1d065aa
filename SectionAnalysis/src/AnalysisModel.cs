using System;
using System.Collections.Generic;
using Geometry;
using Parameters;

namespace SectionAnalysis
{
    /// <summary>
    /// Everything the Solver needs for one run: the section polygons (each polygon's
    /// MaterialIndexProperty is an index into Materials), the material curves and the parameter
    /// sets. The Solver pads the curves of the materials it is given, so a model is used for one
    /// run and copied with Clone for another.
    /// </summary>
    [Serializable]
    public class AnalysisModel : ICloneable
    {
        public List<Polygon> Polygons;
        public List<Material> Materials;
        public CalculationParameters CalculationParams;
        public AnalysisParameters AnalysisParams;
        public ReinforcedConcreteRegulation RCRegulation;

        public AnalysisModel()
        {
            Polygons = new List<Polygon>();
            Materials = new List<Material>();
            CalculationParams = new CalculationParameters();
        }

        /// <summary>
        /// Deep copy: new lists holding clones of every polygon and material, and clones of the
        /// parameter sets that are set.
        /// </summary>
        public object Clone()
        {
            AnalysisModel ans = new AnalysisModel();
            foreach (Polygon pol in Polygons)
            {
                ans.Polygons.Add(pol.Clone());
            }
            foreach (Material mat in Materials)
            {
                ans.Materials.Add(mat.Clone());
            }
            ans.CalculationParams = CalculationParams?.Clone();
            ans.AnalysisParams = (AnalysisParameters)AnalysisParams?.Clone();
            ans.RCRegulation = (ReinforcedConcreteRegulation)RCRegulation?.Clone();
            return ans;
        }
    }
}
