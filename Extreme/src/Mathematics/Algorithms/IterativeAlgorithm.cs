namespace Extreme.Mathematics.Algorithms
{
    /// <summary>
    /// Base of the iterative algorithms: how many iterations they may run and ran, and the
    /// tolerances that <see cref="AlgorithmHelper"/> measures an error or an interval against.
    /// </summary>
    public abstract class IterativeAlgorithm
    {
        /// <summary>The default tolerance: 2^-26, about the square root of the machine precision.</summary>
        protected const double DefaultTolerance = 1.4901161193847656e-08;

        private ConvergenceCriterion convergenceCriterion = ConvergenceCriterion.WithinAnyTolerance;
        private double absoluteTolerance = DefaultTolerance;
        private double relativeTolerance = DefaultTolerance;

        /// <summary>Gets or sets the maximum number of iterations.</summary>
        public abstract int MaxIterations { get; set; }

        /// <summary>Gets the number of iterations of the last run.</summary>
        public abstract int IterationsNeeded { get; }

        /// <summary>Gets or sets how an error is compared with the tolerances.</summary>
        public ConvergenceCriterion ConvergenceCriterion
        {
            get { return convergenceCriterion; }
            set { convergenceCriterion = value; }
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
    }
}
