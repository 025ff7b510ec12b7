using System.Linq;
using Extreme.Statistics.Distributions;
using Extreme.Mathematics.EquationSolvers;
using Extreme.Mathematics;

namespace Extreme.Statistics.Tests
{
    /// <summary>
    /// A statistical hypothesis test whose test statistic and distribution are supplied directly.
    /// </summary>
    /// <remarks>
    /// 	<para>A hypothesis test tests a null hypothesis against an alternative hypothesis, and defines
    /// the critical region that defines when the null hypothesis is rejected. The <see cref="SimpleHypothesisTest"/>
    /// class makes it possible to create tests at runtime from a known value of the test statistic.</para>
    /// </remarks>
    public class SimpleHypothesisTest : HypothesisTest
    {
        private double statistic;

        /// <summary>
        /// Initializes a new instance of the <see cref="SimpleHypothesisTest"/> class.
        /// </summary>
        /// <param name="statistic">The value of the test statistic.</param>
        /// <param name="distribution">The distribution of the test statistic when the null hypothesis is
        /// true.</param>
        public SimpleHypothesisTest(double statistic, ContinuousDistribution distribution)
            : this(statistic, distribution, HypothesisType.OneTailedUpper)
        { }

        /// <summary>
        /// Initializes a new instance of the <see cref="SimpleHypothesisTest"/> class.
        /// </summary>
        public SimpleHypothesisTest(double statistic, ContinuousDistribution distribution, HypothesisType hypothesisType)
            : base(hypothesisType)
        {
            this.statistic = statistic;
            this.Distribution = distribution;
        }

        /// <summary>
        /// This returns the value fixed at construction; the base class uses it with the supplied
        /// distribution to decide rejection.
        /// </summary>
        protected override double CalculateStatistic()
        {
            return statistic;
        }
    }
}
