using System;

namespace Extreme.Mathematics.Algorithms
{
    /// <summary>
    /// A convergence test on one number: the error that <see cref="ErrorEvaluator"/> returns is
    /// compared with a tolerance that may be scaled by the value that <see cref="ValueEvaluator"/>
    /// returns.
    /// </summary>
    public class SimpleConvergenceTest
    {
        private Func<double> errorEvaluator;
        private Func<double> valueEvaluator;
        // 2^-26, about the square root of the machine precision.
        private double absoluteTolerance = 1.4901161193847656e-08;
        private double relativeTolerance = 1.4901161193847656e-08;
        private ConvergenceCriterion convergenceCriterion = ConvergenceCriterion.WithinAnyTolerance;
        private bool enabled = true;
        private double error = double.NaN;

        /// <summary>Gets or sets the function that returns the current error.</summary>
        public Func<double> ErrorEvaluator
        {
            get { return errorEvaluator; }
            set { errorEvaluator = value; }
        }

        /// <summary>Gets or sets the function that returns the value the relative tolerance is scaled by.</summary>
        public Func<double> ValueEvaluator
        {
            get { return valueEvaluator; }
            set { valueEvaluator = value; }
        }

        /// <summary>Gets or sets the absolute tolerance.</summary>
        public double AbsoluteTolerance
        {
            get { return absoluteTolerance; }
            set { absoluteTolerance = value; }
        }

        /// <summary>Gets or sets the relative tolerance.</summary>
        public double RelativeTolerance
        {
            get { return relativeTolerance; }
            set { relativeTolerance = value; }
        }

        /// <summary>
        /// Gets the tolerance in force for the criterion at the current value; setting it sets
        /// both the absolute and the relative tolerance.
        /// </summary>
        public double Tolerance
        {
            get
            {
                double scale = valueEvaluator == null ? 1.0 : Math.Abs(valueEvaluator());
                switch (convergenceCriterion)
                {
                    case ConvergenceCriterion.WithinAbsoluteTolerance:
                        return absoluteTolerance;
                    case ConvergenceCriterion.WithinRelativeTolerance:
                        return relativeTolerance * scale;
                    default:
                        return Math.Max(absoluteTolerance, relativeTolerance * scale);
                }
            }
            set
            {
                absoluteTolerance = value;
                relativeTolerance = value;
            }
        }

        /// <summary>Gets or sets how the error is compared with the tolerance.</summary>
        public ConvergenceCriterion ConvergenceCriterion
        {
            get { return convergenceCriterion; }
            set { convergenceCriterion = value; }
        }

        /// <summary>Gets or sets whether the test takes part.</summary>
        public bool Enabled
        {
            get { return enabled; }
            set { enabled = value; }
        }

        /// <summary>Gets the error found by the last test.</summary>
        public double Error
        {
            get { return error; }
            protected set { error = value; }
        }

        /// <summary>Runs the test.</summary>
        public AlgorithmStatus TestConvergence()
        {
            return TestConvergenceCore();
        }

        /// <summary>
        /// Compares the error with the tolerance: Converged when within it, Busy otherwise,
        /// BadFunction for a NaN error and Divergent for an infinite one.
        /// </summary>
        protected virtual AlgorithmStatus TestConvergenceCore()
        {
            if (!enabled || errorEvaluator == null
                || convergenceCriterion == ConvergenceCriterion.NumberOfIterations)
                return AlgorithmStatus.Busy;
            error = Math.Abs(errorEvaluator());
            if (double.IsNaN(error))
                return AlgorithmStatus.BadFunction;
            if (double.IsInfinity(error))
                return AlgorithmStatus.Divergent;
            return error <= Tolerance ? AlgorithmStatus.Converged : AlgorithmStatus.Busy;
        }
    }
}
