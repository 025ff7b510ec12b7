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
        private bool hasBeenRun;
        private double statistic;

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

        /// <summary>Computes the test statistic unless it has been computed since the last <see cref="Reset"/>.</summary>
        protected void EnsureHasBeenRun()
        {
            if (!hasBeenRun)
            {
                statistic = CalculateStatistic();
                hasBeenRun = true;
            }
        }

        /// <summary>Discards the computed result, so that the next use computes it again.</summary>
        protected void Reset()
        {
            hasBeenRun = false;
        }

        /// <summary>Gets the value of the test statistic.</summary>
        public double Statistic
        {
            get
            {
                EnsureHasBeenRun();
                return statistic;
            }
        }

        /// <summary>Gets the probability of a statistic at least as extreme as the one observed.</summary>
        public double PValue
        {
            get
            {
                EnsureHasBeenRun();
                if (distribution == null) throw GetNoDistributionException();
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

        /// <summary>Gets a summary of the test results.</summary>
        public virtual string Summarize(SummaryOptions options)
        {
            return Summarize("Statistic", options);
        }

        /// <summary>
        /// Gets the common part of a test summary: the statistic under its symbol, the p-value, the
        /// significance level and the decision.
        /// </summary>
        protected string Summarize(string statisticName, SummaryOptions options)
        {
            string format = options == null || options.NumberFormat == null ? "G6" : options.NumberFormat;
            return string.Format("Test statistic ({0}): {1}\nP-value: {2}\nSignificance level: {3}\nReject null hypothesis: {4}\n",
                statisticName, Statistic.ToString(format), PValue.ToString(format),
                significanceLevel.ToString(format), Reject() ? "yes" : "no");
        }

        /// <summary>The common summary of a test whose hypotheses are stated by its distribution alone.</summary>
        protected string SummarizeSimpleTest(string statisticName, SummaryOptions options)
        {
            return Summarize(statisticName, options);
        }

        /// <summary>
        /// Gets the summary of a test of <paramref name="parameterName"/> = <paramref name="value"/>
        /// against the alternative given by <see cref="HypothesisType"/>.
        /// </summary>
        protected string GetSummaryBase(string statisticName, string parameterName, double value, SummaryOptions options)
        {
            string format = options == null || options.NumberFormat == null ? "G6" : options.NumberFormat;
            string relation = hypothesisType == HypothesisType.OneTailedLower ? "<"
                : hypothesisType == HypothesisType.OneTailedUpper ? ">" : "≠";
            return string.Format("Null hypothesis: {0} = {1}\nAlternative hypothesis: {0} {2} {1}\n",
                parameterName, value.ToString(format), relation) + Summarize(statisticName, options);
        }

        /// <summary>The exception for setting a summary value of a test that has a sample.</summary>
        protected static Exception NotSettableDueToSample(string propertyName)
        {
            return new InvalidOperationException(propertyName + " cannot be set: the sample data has been provided.");
        }

        /// <summary>The exception for a test that needs a value that has not been set.</summary>
        protected static Exception NullException()
        {
            return new InvalidOperationException("A value that the test needs has not been set.");
        }

        /// <summary>The exception for summary data that cannot give a result (no observations).</summary>
        protected static Exception InvalidDataException()
        {
            return new InvalidOperationException("The summary data of the sample are not valid.");
        }

        /// <summary>The exception for a test that has no distribution to compare against.</summary>
        internal static Exception GetNoDistributionException()
        {
            return new InvalidOperationException("No distribution has been specified.");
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
