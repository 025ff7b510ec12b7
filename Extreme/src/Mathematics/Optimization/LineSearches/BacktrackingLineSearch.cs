using System;

namespace Extreme.Mathematics.Optimization.LineSearches
{
    /// <summary>
    /// A line search that starts with a step of 1 and shortens it until the value has dropped
    /// enough (the Armijo condition f(a) &lt;= f(0) + c a f'(0)); each shorter step is the minimum
    /// of the parabola through f(0), f'(0) and f(a), kept between a tenth and a half of the step.
    /// </summary>
    public class BacktrackingLineSearch : OneDimensionalOptimizer
    {
        private double descentFactor = 1e-4;
        private double initialValue, initialSlope, step;

        /// <summary>
        /// Initializes a line search for the search directions of <paramref name="optimizer"/>,
        /// which sets its objective function and derivative along each direction.
        /// </summary>
        public BacktrackingLineSearch(DirectionalOptimizer optimizer)
            : base(ExtremumType.Minimum)
        {
            // The search ends on the descent condition, not on the width of a bracket.
            SolutionTest.Enabled = false;
        }

        /// <summary>Gets or sets the fraction c of the predicted decrease that a step must achieve.</summary>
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

        protected override void OnInit()
        {
            base.OnInit();
            initialValue = Evaluate(0.0);
            initialSlope = DerivativeOfObjectiveFunction == null ? double.NaN : EvaluateDerivative(0.0);
            O.Center = 0.0;
            O.CenterValue = initialValue;
            step = 1.0;
            if (initialSlope >= 0)
                ReportFailure(0.0, double.NaN, AlgorithmStatus.BadFunction);
        }

        protected override void Iterate()
        {
            double value = Evaluate(step);
            // Without a derivative any decrease is accepted.
            double bound = double.IsNaN(initialSlope) ? initialValue : initialValue + descentFactor * step * initialSlope;
            if (value <= bound && !(double.IsNaN(initialSlope) && value >= initialValue))
            {
                O.Center = step;
                O.CenterValue = value;
                // The derivative at the accepted step leaves the owner's gradient at the new point.
                if (!double.IsNaN(initialSlope))
                    EvaluateDerivative(step);
                ReportSuccess(step, 0.0);
                return;
            }
            double next = 0.5 * step;
            if (!double.IsNaN(initialSlope) && !double.IsNaN(value) && !double.IsInfinity(value))
            {
                double curvature = value - initialValue - initialSlope * step;
                if (curvature > 0)
                    next = Math.Max(0.1 * step, Math.Min(0.5 * step, -initialSlope * step * step / (2 * curvature)));
            }
            step = next;
            if (step < 1e-20)
                ReportFailure(0.0, step, AlgorithmStatus.RoundOffError);
        }
    }
}
