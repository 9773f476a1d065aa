using System;
using System.Collections.Generic;
using Geometry;

namespace SectionAnalysis
{
    /// <summary>
    /// Drives a non-negative function toward zero on [a, b] (see Brent.GlobalMin). The last call
    /// to f is made at the returned x.
    /// </summary>
    public class BrentGlobalMinimizer
    {
        public int Samples = 24;

        /// <summary>
        /// Returns the smallest f found; xmin is where it occurs. Stops early once f &lt;= toly.
        /// </summary>
        public double MinimizeToZero(double a, double b, double tolx, Func<double, double> f, double toly, out double xmin)
        {
            return Brent.GlobalMin(f, a, b, tolx, toly, Samples, out xmin);
        }
    }

    /// <summary>
    /// Minimum of f(x, Nx, theta, CLPolygonList) over x in [a, b] (see Brent.GlobalMin).
    /// </summary>
    public class _BrentGlobalMinimizer
    {
        public int Samples = 16;

        public double Minimize(double a, double b, double tol, Func<double, double, double, List<CurviLinearPolygon>, double> f, out double xmin,
            double Nx, double theta, List<CurviLinearPolygon> CLPolygonList)
        {
            return Brent.GlobalMin(x => f(x, Nx, theta, CLPolygonList), a, b, tol, double.MinValue, Samples, out xmin);
        }
    }
}
