using System;
using System.Collections.Generic;
using Geometry;

namespace SectionAnalysis
{
    /// <summary>
    /// Brent's method for a root of f in [x1, x2]. zbrent returns false when f has the same sign
    /// at both ends (root is then the end with the smaller |f|) or when MaxIterations run out
    /// (root is then the last estimate). A point with |f| &lt;= toly, or a bracket narrower than
    /// tolx, ends the search.
    /// </summary>
    public class BrentRootFinder
    {
        public double toly = 0;
        public double tolx = 1e-9;
        public int MaxIterations = 100;

        public bool zbrent(Func<double, double> f, double x1, double x2, out double root)
        {
            return Brent.FindRoot(f, x1, x2, tolx, toly, MaxIterations, out root);
        }
    }

    /// <summary>
    /// Brent's method for f(x, a1, a2, a3) = 0 in x; see BrentRootFinder.
    /// </summary>
    public class _BrentRootFinder
    {
        public double toly = 0;
        public double tolx = 1e-9;
        public int MaxIterations = 100;

        public bool zbrent(Func<double, double, double, List<CurviLinearPolygon>, double> f, double x1, double x2, out double root,
            double a1, double a2, List<CurviLinearPolygon> a3)
        {
            return Brent.FindRoot(x => f(x, a1, a2, a3), x1, x2, tolx, toly, MaxIterations, out root);
        }
    }

    public delegate double RootFunction_r(double r, double N_toFind_r, List<CurviLinearPolygon> CLPols, double h, double d,
        double yMaxConc, double yMinConc, double yMaxReinf, double yMinReinf, double YieldStrainLowerReinforcement, double theta,
        double MaxTensileStrainReinf, double MaxCompressiveStrainConcBending, double MaxCompressiveStrainConcAxial);

    /// <summary>
    /// Brent's method for the neutral-axis parameter r of the code-based interaction; the extra
    /// arguments are passed through to f unchanged. See BrentRootFinder.
    /// </summary>
    public class __BrentRootFinder
    {
        public double toly = 0;
        public double tolx = 1e-9;
        public int MaxIterations = 100;

        public bool zbrent(RootFunction_r f, double x1, double x2, out double root,
            double N_toFind_r, List<CurviLinearPolygon> CLPols, double h, double d,
            double yMaxConc, double yMinConc, double yMaxReinf, double yMinReinf, double YieldStrainLowerReinforcement, double theta,
            double MaxTensileStrainReinf, double MaxCompressiveStrainConcBending, double MaxCompressiveStrainConcAxial)
        {
            return Brent.FindRoot(x => f(x, N_toFind_r, CLPols, h, d, yMaxConc, yMinConc, yMaxReinf, yMinReinf, YieldStrainLowerReinforcement,
                theta, MaxTensileStrainReinf, MaxCompressiveStrainConcBending, MaxCompressiveStrainConcAxial),
                x1, x2, tolx, toly, MaxIterations, out root);
        }
    }

    /// <summary>
    /// Brent's root finding (inverse quadratic interpolation, secant and bisection) and Brent's
    /// local minimization (golden section and parabolic interpolation).
    /// </summary>
    internal static class Brent
    {
        const double EPS = 2.2e-16;

        internal static bool FindRoot(Func<double, double> f, double x1, double x2, double tolx, double toly, int maxIterations, out double root)
        {
            double a = x1, b = x2, c, d = 0, e = 0;
            double fa = f(a), fb = f(b), fc;

            if (Math.Abs(fa) <= toly || Math.Abs(fb) <= toly)
            {
                root = Math.Abs(fa) < Math.Abs(fb) ? a : b;
                return true;
            }
            if (!((fa > 0 && fb < 0) || (fa < 0 && fb > 0)))
            {
                root = Math.Abs(fa) < Math.Abs(fb) ? a : b;
                return false;
            }

            c = b;
            fc = fb;
            for (int iter = 0; iter < maxIterations; iter++)
            {
                if ((fb > 0 && fc > 0) || (fb < 0 && fc < 0))
                {
                    c = a;
                    fc = fa;
                    e = d = b - a;
                }
                if (Math.Abs(fc) < Math.Abs(fb))
                {
                    a = b; b = c; c = a;
                    fa = fb; fb = fc; fc = fa;
                }
                double tol1 = 2 * EPS * Math.Abs(b) + 0.5 * tolx;
                double xm = 0.5 * (c - b);
                if (Math.Abs(xm) <= tol1 || fb == 0 || Math.Abs(fb) <= toly)
                {
                    root = b;
                    return true;
                }
                if (Math.Abs(e) >= tol1 && Math.Abs(fa) > Math.Abs(fb))
                {
                    double p, q, r, s = fb / fa;
                    if (a == c)
                    {
                        p = 2 * xm * s;
                        q = 1 - s;
                    }
                    else
                    {
                        q = fa / fc;
                        r = fb / fc;
                        p = s * (2 * xm * q * (q - r) - (b - a) * (r - 1));
                        q = (q - 1) * (r - 1) * (s - 1);
                    }
                    if (p > 0) q = -q;
                    p = Math.Abs(p);
                    double min1 = 3 * xm * q - Math.Abs(tol1 * q);
                    double min2 = Math.Abs(e * q);
                    if (2 * p < Math.Min(min1, min2))
                    {
                        e = d;
                        d = p / q;
                    }
                    else
                    {
                        d = xm;
                        e = d;
                    }
                }
                else
                {
                    d = xm;
                    e = d;
                }
                a = b;
                fa = fb;
                if (Math.Abs(d) > tol1)
                {
                    b += d;
                }
                else
                {
                    b += xm >= 0 ? tol1 : -tol1;
                }
                fb = f(b);
            }
            root = b;
            return false;
        }

        /// <summary>
        /// Brent's local minimizer of f on [a, b]. Stops when x is known within tol, or as soon as
        /// f &lt;= stopValue.
        /// </summary>
        internal static double LocalMin(Func<double, double> f, double a, double b, double tol, double stopValue, int maxIterations, out double xmin)
        {
            const double C = 0.3819660112501051; // (3 - sqrt(5)) / 2
            double eps = Math.Sqrt(EPS);
            double sa = Math.Min(a, b), sb = Math.Max(a, b);
            double x = sa + C * (sb - sa);
            double w = x, v = x, d = 0, e = 0;
            double fx = f(x), fw = fx, fv = fx;

            for (int iter = 0; iter < maxIterations && fx > stopValue; iter++)
            {
                double m = 0.5 * (sa + sb);
                double tol1 = eps * Math.Abs(x) + tol;
                double t2 = 2 * tol1;
                if (Math.Abs(x - m) <= t2 - 0.5 * (sb - sa))
                {
                    break;
                }
                double p = 0, q = 0, r = 0;
                if (Math.Abs(e) > tol1)
                {
                    r = (x - w) * (fx - fv);
                    q = (x - v) * (fx - fw);
                    p = (x - v) * q - (x - w) * r;
                    q = 2 * (q - r);
                    if (q > 0) p = -p; else q = -q;
                    r = e;
                    e = d;
                }
                double u;
                if (Math.Abs(p) < Math.Abs(0.5 * q * r) && p > q * (sa - x) && p < q * (sb - x))
                {
                    d = p / q;
                    u = x + d;
                    if ((u - sa) < t2 || (sb - u) < t2)
                    {
                        d = x < m ? tol1 : -tol1;
                    }
                }
                else
                {
                    e = x < m ? sb - x : sa - x;
                    d = C * e;
                }
                u = Math.Abs(d) >= tol1 ? x + d : (d > 0 ? x + tol1 : x - tol1);
                double fu = f(u);
                if (fu <= fx)
                {
                    if (u < x) sb = x; else sa = x;
                    v = w; fv = fw;
                    w = x; fw = fx;
                    x = u; fx = fu;
                }
                else
                {
                    if (u < x) sa = u; else sb = u;
                    if (fu <= fw || w == x)
                    {
                        v = w; fv = fw;
                        w = u; fw = fu;
                    }
                    else if (fu <= fv || v == x || v == w)
                    {
                        v = u; fv = fu;
                    }
                }
            }
            xmin = x;
            return fx;
        }

        /// <summary>
        /// Minimum of f on [a, b]: f is sampled at n + 1 even steps and Brent's local minimizer
        /// refines the best sample between its neighbours. The search stops as soon as
        /// f &lt;= stopValue. The last call to f is always made at the returned xmin, so callers
        /// may read state that f leaves behind.
        /// </summary>
        internal static double GlobalMin(Func<double, double> f, double a, double b, double tol, double stopValue, int n, out double xmin)
        {
            double lastX = double.NaN;
            Func<double, double> g = x => { lastX = x; return f(x); };

            double step = (b - a) / n;
            double bestX = a, bestF = double.MaxValue;
            int bestI = 0;
            for (int i = 0; i <= n; i++)
            {
                double x = a + i * step;
                double fx = g(x);
                if (fx < bestF)
                {
                    bestF = fx;
                    bestX = x;
                    bestI = i;
                }
                if (fx <= stopValue)
                {
                    break;
                }
            }

            if (bestF > stopValue && step != 0)
            {
                double lo = a + Math.Max(bestI - 1, 0) * step;
                double hi = a + Math.Min(bestI + 1, n) * step;
                double xl;
                double fl = LocalMin(g, lo, hi, tol, stopValue, 200, out xl);
                if (fl < bestF)
                {
                    bestF = fl;
                    bestX = xl;
                }
            }

            if (lastX != bestX)
            {
                bestF = g(bestX);
            }
            xmin = bestX;
            return bestF;
        }
    }
}
