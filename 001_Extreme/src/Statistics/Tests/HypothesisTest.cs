namespace Extreme.Statistics.Tests
{
    using System;
    using Extreme.Mathematics;
    using Extreme.Statistics.Distributions;

    /// <summary>
    /// Base class of the statistical hypothesis tests: a test statistic, its distribution under the
    /// null hypothesis, the kind of alternative, and the significance level.
    /// </summary>
    public abstract class HypothesisTest
    {
        private HypothesisType hypothesisType;
        private double significanceLevel;
        private ContinuousDistribution distribution;

        protected HypothesisTest(HypothesisType hypothesisType)
            : this(hypothesisType, 0.05, null)
        { }

        protected HypothesisTest(HypothesisType hypothesisType, double significanceLevel, ContinuousDistribution distribution)
        {
            this.hypothesisType = hypothesisType;
            this.significanceLevel = significanceLevel;
            this.distribution = distribution;
        }

        /// <summary>Gets or sets the kind of alternative hypothesis.</summary>
        public HypothesisType HypothesisType
        {
            get { return hypothesisType; }
            set { hypothesisType = value; }
        }

        /// <summary>Gets or sets the significance level of the test.</summary>
        public double SignificanceLevel
        {
            get { return significanceLevel; }
            set
            {
                if (value <= 0 || value >= 1) throw new ArgumentOutOfRangeException("value");
                significanceLevel = value;
            }
        }

        /// <summary>Gets the distribution of the test statistic under the null hypothesis.</summary>
        public ContinuousDistribution Distribution
        {
            get { return distribution; }
            protected set { distribution = value; }
        }

        /// <summary>Computes the value of the test statistic (and sets <see cref="Distribution"/>).</summary>
        protected abstract double CalculateStatistic();

        /// <summary>Gets the value of the test statistic.</summary>
        public double Statistic
        {
            get { return CalculateStatistic(); }
        }

        /// <summary>Gets the probability of a statistic at least as extreme as the one observed.</summary>
        public double PValue
        {
            get
            {
                double statistic = CalculateStatistic();
                double lower = distribution.DistributionFunction(statistic);
                switch (hypothesisType)
                {
                    case HypothesisType.OneTailedLower:
                        return lower;
                    case HypothesisType.OneTailedUpper:
                        return 1.0 - lower;
                    default:
                        return 2.0 * Math.Min(lower, 1.0 - lower);
                }
            }
        }

        /// <summary>Gets the confidence interval of the tested quantity, for tests that have one.</summary>
        public virtual Interval GetConfidenceInterval(double confidenceLevel)
        {
            throw new NotSupportedException();
        }

        /// <summary>Gets whether the null hypothesis is rejected at <see cref="SignificanceLevel"/>.</summary>
        public bool Reject()
        {
            return Reject(significanceLevel);
        }

        /// <summary>Gets whether the null hypothesis is rejected at the given significance level.</summary>
        public bool Reject(double significanceLevel)
        {
            return PValue < significanceLevel;
        }
    }
}
