using System;
using Extreme.Mathematics;

namespace Extreme.Statistics.Tests
{
    /// <summary>
    /// Represents a Bartlett test for sample variances.
    /// </summary>
    public sealed class BartlettTest : MultiSampleTest
    {
        #region Constructors

        /// <summary>
        /// Initializes a new instance of <see cref="BartlettTest"/> with no
        /// underlying data.
        /// </summary>
        public BartlettTest()
            : base(HypothesisType.OneTailedUpper)
        {
        }

        /// <summary>
        /// Initializes a new instance of <see cref="BartlettTest"/> based on
        /// given samples.
        /// </summary>
        /// <param name="samples">
        /// An array of <see cref="NumericalVariable"/> objects containing the
        /// samples to be compared.
        /// </param>
        public BartlettTest(NumericalVariable[] samples)
            : base(samples, HypothesisType.OneTailedUpper, 0.05, null)
        {
        }

        /// <summary>
        /// Initializes a new instance of <see cref="BartlettTest"/> based on
        /// given samples.
        /// </summary>
        /// <param name="samples">
        /// A <see cref="VariableCollection"/> of <see cref="NumericalVariable"/>
        /// objects containing the samples to be compared.
        /// </param>
        public BartlettTest(VariableCollection samples)
            : base(samples, HypothesisType.OneTailedUpper, 0.05, null)
        {
        }

        #endregion Constructors

        #region Methods

        /// <summary>
        /// Performs the actual test calculation.
        /// </summary>
        protected override double CalculateStatistic()
        {
            // Sums over samples with dF = n - 1: Σ dF ln s², Σ 1/dF, and Σ dF s², which becomes
            // the pooled variance.
            double weightedSum = 0;
            double multiplicatedSum = 0;
            double reciprocalSum = 0;
            int degreesOfFreedom = 0;
            foreach (NumericalVariable sample in Samples)
            {
                // A sample of length 1 gives dF = 0, so 1/dF is infinite.
                int dF = sample.Length - 1;

                multiplicatedSum += dF * Math.Log(sample.Variance);
                reciprocalSum += 1.0 / dF;
                weightedSum += dF * sample.Variance;
                degreesOfFreedom += dF;
            }

            // The pooled variance is divided by the total degrees of freedom.
            weightedSum /= degreesOfFreedom;
            Distribution = new Distributions.ChiSquareDistribution(
                Samples.Count - 1);
            // Bartlett statistic divided by its correction factor 1 + (Σ1/dF - 1/N)/(3(k-1)).
            // Example: 3 samples of 11 give 1 + (0.3 - 1/30)/6 ≈ 1.044.
            return (degreesOfFreedom * Math.Log(weightedSum) - multiplicatedSum) /
                (1.0 + (reciprocalSum - 1.0 / degreesOfFreedom) / (3 *
                (Samples.Count - 1)));
        }

        /// <summary>
        /// Gets the number of remaining degrees of freedom.
        /// </summary>
        public double DegreesOfFreedom
        {
            get { return Samples.Count - 1; }
        }

        /// <summary>
        /// Returns a <see cref="String"/> containing a textual summary of
        /// the findings of the test.
        /// </summary>
        /// <param name="options">
        /// A <see cref="SummaryOptions"/> value describing what is to be included
        /// in the summary.
        /// </param>
        /// <returns>
        /// A <see cref="String"/> that summarizes the test results.
        /// </returns>
        public override string Summarize(SummaryOptions options)
        {
            EnsureHasBeenRun();

            return String.Format("Degrees of freedom: {0}", DegreesOfFreedom) +
                base.Summarize("χ²", options);
        }

        #endregion
    }
}
