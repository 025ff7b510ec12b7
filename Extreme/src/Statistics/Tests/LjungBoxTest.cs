using System;
using Extreme.Statistics.Distributions;
using Extreme.Statistics.TimeSeriesAnalysis;

namespace Extreme.Statistics.Tests
{
    /// <summary>
    /// Tests whether all of the autocorrelation at lags 1 through
    /// a specified lag are all equal to zero.
    /// </summary>
    /// <remarks>
    /// <para>
    /// This is the so-called "portmanteau" test of Box and Pierce.
    /// </para>
    /// </remarks>
    /// <example>
    /// <code language="VB">
    /// Module Example
    ///     Sub Main()
    ///         Dim x = NumericalVariable.Realization(7.1, 4.7, 2.2, 6.3, 5.2)
    ///         Dim test As New LjungBoxTest(x, 2, 1)
    ///         Dim summary = test.GetResultSummary()
    ///         Console.WriteLine(summary)
    ///     End Sub
    /// End Module
    /// ' The program produces the output:
    /// '   Ljung-Box test (upper-tailed):
    /// '     Statistic X-squared = 2.9582, df = 1, P = 0.08536
    /// '     sample estimates:
    /// '             Lag Autocorrelation
    /// '               0           1.000
    /// '               1          -0.261
    /// '               2          -0.543
    /// </code>
    /// <code language="C#">
    /// using System;
    /// using Extreme.Statistics.Tests;
    ///
    /// class Example
    /// {
    ///     static void Main()
    ///     {
    ///         var x = NumericalVariable.Realization(7.1, 4.7, 2.2, 6.3, 5.2);
    ///         var test = new LjungBoxTest(x, 2, 1);
    ///         var summary = test.GetResultSummary();
    ///         Console.WriteLine(summary);
    ///     }
    /// }
    /// // The program produces the output:
    /// //   Ljung-Box test (upper-tailed):
    /// //     Statistic X-squared = 2.9582, df = 1, P = 0.08536
    /// //     sample estimates:
    /// //             Lag Autocorrelation
    /// //               0           1.000
    /// //               1          -0.261
    /// //               2          -0.543
    /// </code>
    /// </example>
    public sealed class LjungBoxTest : OneSampleTest
    {
        /// <summary>
        /// Maximum lag tested, always at least 1 when set through the constructor or Order.
        /// </summary>
        private int order;

        /// <summary>
        /// Subtracted from order to give the chi-square degrees of freedom. For example, order 2
        /// with 1 fitted parameter gives df = 1.
        /// </summary>
        private int fitDegreesOfFreedom;

        /// <summary>
        /// Constructs a new Ljung-Box test for a given <paramref name="sample"/>.
        /// </summary>
        /// <param name="sample">The sample.</param>
        /// <param name="order">The maximum lag at which to test autocorrelation.</param>
        /// <param name="fitDegreesOfFreedom">The degrees of freedom in a time series
        /// model that was fitted to the data in <paramref name="sample"/>.</param>
        public LjungBoxTest(NumericalVariable sample, int order,
            int fitDegreesOfFreedom) :
            base(sample, HypothesisType.OneTailedUpper, 0.05, null)
        {
            // A lag of zero or less leaves no terms in the statistic's sum.
            if (order <= 0) throw new ArgumentOutOfRangeException("order");
            if (fitDegreesOfFreedom < 0)
                throw new ArgumentOutOfRangeException("fitDegreesOfFreedom");
            this.order = order;
            this.fitDegreesOfFreedom = fitDegreesOfFreedom;
        }

        /// <summary>
        /// Constructs a new Ljung-Box test for a given <paramref name="sample"/>.
        /// </summary>
        /// <param name="sample">The sample.</param>
        /// <param name="order">The maximum lag at which to test autocorrelation.</param>
        public LjungBoxTest(NumericalVariable sample, int order)
            : this(sample, order, 0)
        { }

        /// <summary>
        /// Calculates and returns the test statistic for this test.
        /// </summary>
        /// <returns>A <see cref="System.Double" /> containing
        /// this test's statistic.</returns>
        protected override double CalculateStatistic()
        {
            // The returned array is indexed by lag, with lag 0 included, so sacf[1] through
            // sacf[order] are the lags that are tested.
            var sacf = TimeSeriesFunctions.AutocorrelationFunction(Sample, order);
            var n = Sample.Length;
            var sum = 0.0;

            // Each squared autocorrelation is divided by the number of pairs at that lag, n - i.
            // If order reaches n, this divides by zero.
            for (var i = 1; i <= order; ++i)
                sum += sacf[i] * sacf[i] / (n - i);

            // The distribution is rebuilt on every calculation, so changes to Order or
            // FitDegreesOfFreedom take effect the next time the statistic is computed.
            Distribution = new ChiSquareDistribution(order - fitDegreesOfFreedom);
            // Q = n(n+2) times the sum of r_i^2/(n-i). The 2.0 forces floating-point arithmetic,
            // so n*(n+2) cannot overflow int.
            return n * (n + 2.0) * sum;
        }

        /// <summary>
        /// Gets or sets the maximum lag at which to test autocorrelation,
        /// or the number of lags to test.
        /// </summary>
        /// <value>The maximum lag at which to test for autocorrelation.</value>
        public int Order
        {
            get { return order; }
            // Unlike the Sample setter, this setter does not call Reset, so a result that was
            // already computed stays as it is.
            set
            {
                if (value <= 0)
                    throw new ArgumentOutOfRangeException("value");
                order = value;
            }
        }

        /// <summary>
        /// Gets or sets the degrees of freedom in a time series
        /// model that was fitted to the data in <see cref="OneSampleTest{T}.Sample"/>.
        /// </summary>
        public int FitDegreesOfFreedom
        {
            get { return fitDegreesOfFreedom; }
            // There is no range check here, unlike in the constructor, and Reset is not called.
            set { fitDegreesOfFreedom = value; }
        }
    }
}
