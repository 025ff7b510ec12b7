using System;

namespace Extreme.Mathematics.Optimization.LineSearches
{
    /// <summary>
    /// The line search of Moré and Thuente: it looks for a step that satisfies the strong Wolfe
    /// conditions f(a) &lt;= f(0) + mu a f'(0) and |f'(a)| &lt;= eta |f'(0)|, keeping an interval of
    /// uncertainty and choosing each trial by cubic and quadratic interpolation of the values and
    /// derivatives at its ends.
    /// </summary>
    public class MoreThuenteLineSearch : OneDimensionalOptimizer
    {
        // Trials are kept within these bounds, and the interval is no narrower than this
        // fraction of its upper end.
        private const double MinStep = 1e-20, MaxStep = 1e20, IntervalTolerance = 1e-10;

        private double descentFactor = 1e-4;
        private double curvatureFactor = 0.9;

        // The state of the search: the best step so far (x), the other end of the interval (y),
        // the trial step, the interval bounds and widths.
        private double initialValue, initialSlope, slopeTest;
        private double stx, fx, gx, sty, fy, gy, stp, stmin, stmax, width, width1;
        private bool bracketed;
        private int stage;

        /// <summary>
        /// Initializes a line search for the search directions of <paramref name="optimizer"/>,
        /// which sets its objective function and derivative along each direction.
        /// </summary>
        public MoreThuenteLineSearch(DirectionalOptimizer optimizer)
            : base(ExtremumType.Minimum)
        {
            // The search ends on the Wolfe conditions, not on the width of a bracket.
            SolutionTest.Enabled = false;
        }

        /// <summary>Gets or sets the factor mu of the sufficient-decrease condition.</summary>
        public double DescentFactor
        {
            get { return descentFactor; }
            set
            {
                if (value <= 0 || value >= 1)
                    throw new ArgumentOutOfRangeException("value");
                descentFactor = value;
            }
        }

        /// <summary>Gets or sets the factor eta of the curvature condition.</summary>
        public double CurvatureFactor
        {
            get { return curvatureFactor; }
            set
            {
                if (value <= 0 || value >= 1)
                    throw new ArgumentOutOfRangeException("value");
                curvatureFactor = value;
            }
        }

        protected override void OnInit()
        {
            base.OnInit();
            if (DerivativeOfObjectiveFunction == null)
                ThrowHelper.ThrowInvalidOperation("optNoDerivative");
            initialValue = Evaluate(0.0);
            initialSlope = EvaluateDerivative(0.0);
            O.Center = 0.0;
            O.CenterValue = initialValue;
            if (!(initialSlope < 0))
            {
                ReportFailure(0.0, double.NaN, AlgorithmStatus.BadFunction);
                return;
            }
            bracketed = false;
            stage = 1;
            slopeTest = descentFactor * initialSlope;
            width = MaxStep - MinStep;
            width1 = 2 * width;
            stx = sty = 0.0;
            fx = fy = initialValue;
            gx = gy = initialSlope;
            stp = 1.0;
            stmin = 0.0;
            stmax = stp + 4.0 * stp;
        }

        protected override void Iterate()
        {
            double f = Evaluate(stp);
            double g = EvaluateDerivative(stp);
            if (double.IsNaN(f) || double.IsNaN(g))
            {
                ReportFailure(O.Center, double.NaN, AlgorithmStatus.BadFunction);
                return;
            }
            double ftest = initialValue + stp * slopeTest;
            if (f <= O.CenterValue)
            {
                O.Center = stp;
                O.CenterValue = f;
            }
            if (stage == 1 && f <= ftest && g >= 0)
                stage = 2;

            if (f <= ftest && Math.Abs(g) <= curvatureFactor * -initialSlope)
            {
                O.Center = stp;
                O.CenterValue = f;
                ReportSuccess(stp, 0.0);
                return;
            }
            if ((bracketed && (stp <= stmin || stp >= stmax)) || (bracketed && stmax - stmin <= IntervalTolerance * stmax)
                || (stp == MaxStep && f <= ftest && g <= slopeTest) || (stp == MinStep && (f > ftest || g >= slopeTest)))
            {
                // Round-off or the step bounds keep the conditions from being met: the best step
                // found so far stands.
                ReportFailure(O.Center, double.NaN, AlgorithmStatus.RoundOffError);
                return;
            }

            if (stage == 1 && f <= fx && f > ftest)
            {
                // In the first stage the step works on the modified function f(a) - mu a f'(0).
                double fm = f - stp * slopeTest, fxm = fx - stx * slopeTest, fym = fy - sty * slopeTest;
                double gm = g - slopeTest, gxm = gx - slopeTest, gym = gy - slopeTest;
                Step(ref stx, ref fxm, ref gxm, ref sty, ref fym, ref gym, ref stp, fm, gm, ref bracketed, stmin, stmax);
                fx = fxm + stx * slopeTest;
                fy = fym + sty * slopeTest;
                gx = gxm + slopeTest;
                gy = gym + slopeTest;
            }
            else
                Step(ref stx, ref fx, ref gx, ref sty, ref fy, ref gy, ref stp, f, g, ref bracketed, stmin, stmax);

            if (bracketed)
            {
                // Bisect when the interval does not shrink fast enough.
                if (Math.Abs(sty - stx) >= 0.66 * width1)
                    stp = stx + 0.5 * (sty - stx);
                width1 = width;
                width = Math.Abs(sty - stx);
                stmin = Math.Min(stx, sty);
                stmax = Math.Max(stx, sty);
            }
            else
            {
                stmin = stp + 1.1 * (stp - stx);
                stmax = stp + 4.0 * (stp - stx);
            }
            stp = Math.Min(Math.Max(stp, MinStep), MaxStep);
            if ((bracketed && (stp <= stmin || stp >= stmax)) || (bracketed && stmax - stmin <= IntervalTolerance * stmax))
                stp = stx;
        }

        /// <summary>
        /// Chooses the next trial step from the ends of the interval (x, y) and the trial t, and
        /// narrows the interval: a higher value at the trial, or a derivative of the other sign,
        /// brackets the minimum.
        /// </summary>
        private static void Step(ref double stx, ref double fx, ref double dx, ref double sty, ref double fy, ref double dy,
            ref double stp, double fp, double dp, ref bool bracketed, double stpmin, double stpmax)
        {
            double sgnd = dp * Math.Sign(dx);
            double stpf, theta, s, gamma, p, q, r, stpc, stpq;
            if (fp > fx)
            {
                // A higher value: the minimum lies between x and the trial.
                theta = 3.0 * (fx - fp) / (stp - stx) + dx + dp;
                s = Math.Max(Math.Abs(theta), Math.Max(Math.Abs(dx), Math.Abs(dp)));
                gamma = s * Math.Sqrt((theta / s) * (theta / s) - (dx / s) * (dp / s));
                if (stp < stx) gamma = -gamma;
                p = (gamma - dx) + theta;
                q = ((gamma - dx) + gamma) + dp;
                r = p / q;
                stpc = stx + r * (stp - stx);
                stpq = stx + ((dx / ((fx - fp) / (stp - stx) + dx)) / 2.0) * (stp - stx);
                stpf = Math.Abs(stpc - stx) < Math.Abs(stpq - stx) ? stpc : stpc + (stpq - stpc) / 2.0;
                bracketed = true;
            }
            else if (sgnd < 0)
            {
                // A lower value with a derivative of the other sign: the minimum is bracketed.
                theta = 3.0 * (fx - fp) / (stp - stx) + dx + dp;
                s = Math.Max(Math.Abs(theta), Math.Max(Math.Abs(dx), Math.Abs(dp)));
                gamma = s * Math.Sqrt((theta / s) * (theta / s) - (dx / s) * (dp / s));
                if (stp > stx) gamma = -gamma;
                p = (gamma - dp) + theta;
                q = ((gamma - dp) + gamma) + dx;
                r = p / q;
                stpc = stp + r * (stx - stp);
                stpq = stp + (dp / (dp - dx)) * (stx - stp);
                stpf = Math.Abs(stpc - stp) > Math.Abs(stpq - stp) ? stpc : stpq;
                bracketed = true;
            }
            else if (Math.Abs(dp) < Math.Abs(dx))
            {
                // A lower value, the same sign and a smaller derivative.
                theta = 3.0 * (fx - fp) / (stp - stx) + dx + dp;
                s = Math.Max(Math.Abs(theta), Math.Max(Math.Abs(dx), Math.Abs(dp)));
                gamma = s * Math.Sqrt(Math.Max(0.0, (theta / s) * (theta / s) - (dx / s) * (dp / s)));
                if (stp > stx) gamma = -gamma;
                p = (gamma - dp) + theta;
                q = (gamma + (dx - dp)) + gamma;
                r = p / q;
                if (r < 0 && gamma != 0)
                    stpc = stp + r * (stx - stp);
                else if (stp > stx)
                    stpc = stpmax;
                else
                    stpc = stpmin;
                stpq = stp + (dp / (dp - dx)) * (stx - stp);
                if (bracketed)
                {
                    stpf = Math.Abs(stpc - stp) < Math.Abs(stpq - stp) ? stpc : stpq;
                    stpf = stp > stx ? Math.Min(stp + 0.66 * (sty - stp), stpf) : Math.Max(stp + 0.66 * (sty - stp), stpf);
                }
                else
                {
                    stpf = Math.Abs(stpc - stp) > Math.Abs(stpq - stp) ? stpc : stpq;
                    stpf = Math.Max(stpmin, Math.Min(stpmax, stpf));
                }
            }
            else
            {
                // A lower value, the same sign and a derivative that does not decrease.
                if (bracketed)
                {
                    theta = 3.0 * (fp - fy) / (sty - stp) + dy + dp;
                    s = Math.Max(Math.Abs(theta), Math.Max(Math.Abs(dy), Math.Abs(dp)));
                    gamma = s * Math.Sqrt((theta / s) * (theta / s) - (dy / s) * (dp / s));
                    if (stp > sty) gamma = -gamma;
                    p = (gamma - dp) + theta;
                    q = ((gamma - dp) + gamma) + dy;
                    r = p / q;
                    stpf = stp + r * (sty - stp);
                }
                else
                    stpf = stp > stx ? stpmax : stpmin;
            }

            if (fp > fx)
            {
                sty = stp; fy = fp; dy = dp;
            }
            else
            {
                if (sgnd < 0)
                {
                    sty = stx; fy = fx; dy = dx;
                }
                stx = stp; fx = fp; dx = dp;
            }
            stp = stpf;
        }
    }
}
