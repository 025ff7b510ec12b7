using System;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;
using System.Reflection;
using System.Threading;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;

namespace Extreme.Collections
{
    /// <summary>
    /// Provides built-in aggregators and methods to create new aggregators.
    /// </summary>
    /// <seealso cref="IAggregator{TIn,TOut}"/>
    public static class Aggregators
    {
        private static Aggregator2Group<double> _correlation;

        private static AggregatorGroup<double> _count;

        private static Aggregator2Group<double> _covariance;

        private static AggregatorGroup _first;

        private static AggregatorGroup<double> _skewness;

        private static AggregatorGroup<double> _kurtosis;

        private static AggregatorGroup _last;

        private static AggregatorGroup _max;

        private static AggregatorGroup<double> _mean;

        private static AggregatorGroup _min;

        private static AggregatorGroup _median;

        private static AggregatorGroup _firstQuartile;

        private static AggregatorGroup _thirdQuartile;

        private static AggregatorGroup<double> _sum;

        private static AggregatorGroup<double> _variance;

        private static AggregatorGroup<double> _standardDeviation;

        private static Aggregator2Group<double> _weightedMean;

        private static Aggregator2Group<double> _weightedVariance;

        private static Aggregator2Group<double> _weightedStandardDeviation;

        /// <summary>
        /// Gets an <see cref="Aggregator2Group{T}"/> that can compute the
        /// sample correlation between two variables.
        /// </summary>
        /// <overloads>This property has the following overloads:
        /// <list type="table">
        ///     <item>
        ///         <term><see cref="Aggregators.Correlation"/></term>
        ///         <description>Computes the sample correlation between two variables.</description>
        ///     </item>
        /// </list>
        /// </overloads>
        /// <value>
        /// A <see cref="Aggregator2Group{T}"/> that can compute the
        /// sample correlation.
        /// </value>
        public static Aggregator2Group<double> Correlation
        {
            get
            {
                if (ReferenceEquals(_correlation, null))
                {
                    // Lazy one-time creation. CompareExchange stores the new instance only if the
                    // field is still null, so when threads race, every caller ends up with the
                    // same instance and the extra ones are dropped. The field is re-read afterward
                    // for that reason.
                    Interlocked.CompareExchange(ref _correlation, new CorrelationImpl(), null);
                }
                return _correlation;
            }
        }

        /// <summary>
        /// Gets an <see cref="AggregatorGroup{T}"/> that counts the number of
        /// non-missing elements in a subgroup.
        /// </summary>
        /// <overloads>This property has the following overloads:
        /// <list type="table">
        ///     <item>
        ///         <term><see cref="Aggregators.Count"/></term>
        ///         <description> An <see cref="AggregatorGroup{T}"/> that counts the number of
        /// non-missing elements in a subgroup.</description>
        ///     </item>
        /// </list>
        /// </overloads>
        /// <remarks>
        /// <para>
        /// The <b>Count</b> aggregator counts the number of non-missing elements
        /// in each subgroup.
        /// </para>
        /// </remarks>
        /// <example>
        /// <p>
        /// <b>Getting the number of non-missing observations in each state</b>
        /// </p>
        /// <p>The following code computes the number of
        /// cases in each state. Because cases with no state have
        /// a missing value for the state indices,
        /// they are not included:
        /// </p>
        /// <code language="CS" source="NumericsExamples\Aggregators.cs" region="Count" />
        /// </example>
        public static AggregatorGroup<double> Count
        {
            get
            {
                if (ReferenceEquals(_count, null))
                {
                    // Same lazy, race-tolerant initialization: the first instance stored wins.
                    Interlocked.CompareExchange(ref _count, new CountImpl(), null);
                }
                return _count;
            }
        }

        /// <summary>
        /// Gets an <see cref="Aggregator2Group{T}"/> that can compute the
        /// population covariance between two variables.
        /// </summary>
        /// <overloads>This property has the following overloads:
        /// <list type="table">
        ///     <item>
        ///         <term><see cref="Aggregators.Covariance"/></term>
        ///         <description>Computes the population covariance between two variables.</description>
        ///     </item>
        /// </list>
        /// </overloads>
        /// <value>
        /// An <see cref="Aggregator2Group{T}"/> that can compute the
        /// population covariance between two variables.
        /// </value>
        public static Aggregator2Group<double> Covariance
        {
            get
            {
                if (ReferenceEquals(_covariance, null))
                {
                    Interlocked.CompareExchange(ref _covariance, new CovarianceImpl(), null);
                }
                return _covariance;
            }
        }

        /// <summary>
        /// Creates an <see cref="AggregatorGroup{T}"/> instance based on
        /// a method with a <see cref="Vector{U}"/> as its only argument.
        /// </summary>
        /// <typeparam name="U">The element type of the input vector.</typeparam>
        /// <typeparam name="T">The element type of the output.</typeparam>
        /// <param name="f">A method that takes a vector as its only argument and
        /// returns a value.</param>
        public static AggregatorGroup<T> Create<U, T>(Func<Vector<U>, T> f)
        {
            // Wraps the delegate so that it is called with each subgroup's values as a vector.
            return new AggregatorGroup<T>.FunctionAggregatorGroup<U>(f);
        }

        /// <summary>
        /// Gets an <see cref="AggregatorGroup"/> that computes the
        /// value of the first element in each subgroup.
        /// </summary>
        /// <overloads>This property has the following overloads:
        /// <list type="table">
        ///     <item>
        ///         <term><see cref="Aggregators.First"/></term>
        ///         <description>Gets an <see cref="AggregatorGroup"/> that computes the
        /// value of the first element in each subgroup.</description>
        ///     </item>
        /// </list>
        /// </overloads>
        /// <remarks>
        /// <para>
        /// The <b>First</b> aggregator computes the value of the first element in
        /// each subgroup.
        /// </para>
        /// <para>
        /// This aggregator works similar to the first function in R and
        /// the first or row_first functions in SQL.
        /// </para>
        /// </remarks>
        /// <example>
        /// <p>
        /// <b>Getting the first value in each subgroup</b>
        /// </p>
        /// <p> The following code computes the first case in each state.
        /// We first eliminate all cases with missing values for the state. We use
        /// the same
        /// variable for the subgroup lengths and indices, which we can do if the
        /// group
        /// indices are sorted.
        /// </p>
        /// <code language="CS" source="NumericsExamples\Aggregators.cs" region="First" />
        /// </example>
        public static AggregatorGroup First
        {
            get
            {
                if (ReferenceEquals(_first, null))
                {
                    Interlocked.CompareExchange(ref _first, new FirstImpl(), null);
                }
                return _first;
            }
        }

        /// <summary>
        /// Gets an <see cref="AggregatorGroup"/> that computes the sample
        /// skewness of a subgroup.
        /// </summary>
        /// <overloads>This property has the following overloads:
        /// <list type="table">
        ///     <item>
        ///         <term><see cref="Aggregators.Skewness"/></term>
        ///         <description>Computes the sample skewness of a subgroup.</description>
        ///     </item>
        /// </list>
        /// </overloads>
        /// <value>
        /// An <see cref="AggregatorGroup"/> that computes the sample
        /// skewness of a subgroup.
        /// </value>
        public static AggregatorGroup<double> Skewness
        {
            get
            {
                if (ReferenceEquals(_skewness, null))
                {
                    Interlocked.CompareExchange(ref _skewness, new SkewnessImpl(), null);
                }
                return _skewness;
            }
        }

        /// <summary>
        /// Gets an <see cref="AggregatorGroup"/> that computes the sample
        /// kurtosis of a subgroup.
        /// </summary>
        /// <overloads>This property has the following overloads:
        /// <list type="table">
        ///     <item>
        ///         <term><see cref="Aggregators.Kurtosis"/></term>
        ///         <description>Computes the sample kurtosis of a subgroup.</description>
        ///     </item>
        /// </list>
        /// </overloads>
        /// <value>
        /// An <see cref="AggregatorGroup"/> that computes the sample
        /// kurtosis of a subgroup.
        /// </value>
        public static AggregatorGroup<double> Kurtosis
        {
            get
            {
                if (ReferenceEquals(_kurtosis, null))
                    Interlocked.CompareExchange(ref _kurtosis, new KurtosisImpl(), null);
                return _kurtosis;
            }
        }

        /// <summary>
        /// Gets an <see cref="AggregatorGroup"/> that computes the
        /// value of the last element in each subgroup.
        /// </summary>
        /// <overloads>This property has the following overloads:
        /// <list type="table">
        ///     <item>
        ///         <term><see cref="Aggregators.Last"/></term>
        ///         <description> An <see cref="AggregatorGroup"/> that computes the
        /// value of the last element in each subgroup.</description>
        ///     </item>
        /// </list>
        /// </overloads>
        /// <remarks>
        /// <para>
        /// The <b>Last</b> aggregator computes the value of the last element
        /// in each subgroup.
        /// </para>
        /// <para>
        /// This aggregator works similar to the last function in R and
        /// the last or row_last functions in SQL.
        /// </para>
        /// </remarks>
        /// <example>
        /// <p>
        /// <b>Getting the last value in each subgroup</b>
        /// </p>
        /// <p> The following code computes the last case in each state.
        /// We first eliminate all cases with missing values for the state. We use
        /// the same variable for the subgroup lengths and indices,
        /// which we can do if the group indices are sorted.
        /// </p>
        /// <code language="CS" source="NumericsExamples\Aggregators.cs" region="Last" />
        /// </example>
        public static AggregatorGroup Last
        {
            get
            {
                if (ReferenceEquals(_last, null))
                {
                    Interlocked.CompareExchange(ref _last, new LastImpl(), null);
                }
                return _last;
            }
        }

        /// <summary>
        /// Gets an <see cref="AggregatorGroup"/> that computes the
        /// maximum values in each subgroup.
        /// </summary>
        /// <overloads>This property has the following overloads:
        /// <list type="table">
        ///     <item>
        ///         <term><see cref="Aggregators.Max"/></term>
        ///         <description> An <see cref="AggregatorGroup"/> that computes the
        /// maximum values in each subgroup.</description>
        ///     </item>
        /// </list>
        /// </overloads>
        /// <remarks>
        /// <para>
        /// The <b>Max</b> aggregator computes the maximum value in each subgroup.
        /// It returns
        /// <see cref="ElementType{T}.NaN"/> if one of the elements in the
        /// subgroup has the value <see cref="ElementType{T}.NaN"/>.
        /// </para>
        /// </remarks>
        /// <example>
        /// <p>
        /// <b>Getting the highest value of a variable by subject</b>
        /// </p>
        /// <p>
        /// The following example computes the maximum
        /// value of a variable in each group.
        /// </p>
        /// <code language="CS" source="NumericsExamples\Aggregators.cs" region="Max" />
        /// </example>
        public static AggregatorGroup Max
        {
            get
            {
                if (ReferenceEquals(_max, null))
                {
                    Interlocked.CompareExchange(ref _max, new MaxImpl(), null);
                }
                return _max;
            }
        }

        /// <summary>
        /// Gets an <see cref="AggregatorGroup{T}"/> that can compute the
        /// arithmetic mean (average) of elements in each subgroup.
        /// </summary>
        /// <overloads>This property has the following overloads:
        /// <list type="table">
        ///     <item>
        ///         <term><see cref="Aggregators.Mean"/></term>
        ///         <description>Computes the arithmetic mean (average) of elements in each subgroup.</description>
        ///     </item>
        /// </list>
        /// </overloads>
        /// <remarks>
        /// <para>
        /// The <b>Mean</b> aggregator computes the arithmetic mean of the
        /// non-missing elements in each subgroup.
        /// </para>
        /// </remarks>
        /// <example>
        /// <p>
        /// <b>Getting the weighted mean of each group</b>
        /// </p>
        /// <p>The following example demonstrates the difference between a
        /// simple mean and a weighted mean, and how to compute a weighted mean.
        /// </p>
        /// <code language="CS" source="NumericsExamples\Aggregators.cs" region="Mean" />
        /// <p>The weighted mean of the <c>f</c> variable is 3.9, not 3.0,
        /// because the cases where <c>f=5</c> are weighted more heavily.
        /// </p>
        /// <p>The weighted means of the <c>x</c> variable are the same as the
        /// simple means.
        /// Because the <c>weight</c> variable does not vary within subgroups,
        /// it has no
        /// effect on
        /// computing grouped weighted means.
        /// </p>
        /// </example>
        public static AggregatorGroup<double> Mean
        {
            get
            {
                if (ReferenceEquals(_mean, null))
                {
                    Interlocked.CompareExchange(ref _mean, new MeanImpl(), null);
                }
                return _mean;
            }
        }

        /// <summary>
        /// Gets an <see cref="AggregatorGroup"/> that computes the
        /// minimum values in each subgroup.
        /// </summary>
        /// <overloads>This property has the following overloads:
        /// <list type="table">
        ///     <item>
        ///         <term><see cref="Aggregators.Min"/></term>
        ///         <description>Computes the
        /// minimum values in each subgroup.</description>
        ///     </item>
        /// </list>
        /// </overloads>
        /// <remarks>
        /// <para>
        /// The <b>Min</b> aggregator computes the minimum value in each subgroup.
        /// It returns
        /// <see cref="ElementType{T}.NaN"/> if one of the elements in the
        /// subgroup has the value <see cref="ElementType{T}.NaN"/>.
        /// </para>
        /// </remarks>
        /// <example>
        /// <p>
        /// <b>Getting the lowest value of a variable by subject</b>
        /// </p>
        /// <p>
        /// The following example computes the minimum
        /// value of a variable in each group.
        /// </p>
        /// <code language="CS" source="NumericsExamples\Aggregators.cs" region="Min" />
        /// </example>
        public static AggregatorGroup Min
        {
            get
            {
                if (ReferenceEquals(_min, null))
                {
                    Interlocked.CompareExchange(ref _min, new MinImpl(), null);
                }
                return _min;
            }
        }

        /// <summary>
        /// Gets an <see cref="AggregatorGroup"/> that computes the
        /// median value of in each subgroup.
        /// </summary>
        /// <overloads>This property has the following overloads:
        /// <list type="table">
        ///     <item>
        ///         <term><see cref="Aggregators.Median"/></term>
        ///         <description>Computes the
        /// median value of in each subgroup.</description>
        ///     </item>
        /// </list>
        /// </overloads>
        /// <remarks>
        /// <para>
        /// The <b>Median</b> aggregator computes the median value of each subgroup.
        /// It returns
        /// <see cref="ElementType{T}.NaN"/> if one of the elements in the
        /// subgroup has the value <see cref="ElementType{T}.NaN"/>.
        /// </para>
        /// </remarks>
        /// <example>
        /// <p>
        /// <b>Computing the median of a variable by state</b>
        /// </p>
        /// <p>
        /// The following code computes the median of all students by school.
        /// We first eliminate all students with missing values for the state. This
        /// is done by making a new, shorter array of state names containing only the
        /// non-missing elements. We also have to make a new array of test scores that
        /// contains just the scores of students with valid state values.
        /// We use the same
        /// variable for the subgroup lengths and indices, which we can do if the
        /// group
        /// indices are sorted.
        /// </p>
        /// <code language="CS" source="NumericsExamples\Aggregators.cs" region="Median" />
        /// </example>
        public static AggregatorGroup Median
        {
            get
            {
                if (ReferenceEquals(_median, null))
                {
                    // Median is the quantile aggregator at probability 0.5.
                    Interlocked.CompareExchange(ref _median, new QuantileImpl(0.5), null);
                }
                return _median;
            }
        }

        /// <summary>
        /// Gets an <see cref="AggregatorGroup"/> that computes the
        /// first quartile value of in each subgroup.
        /// </summary>
        /// <overloads>This property has the following overloads:
        /// <list type="table">
        ///     <item>
        ///         <term><see cref="Aggregators.FirstQuartile"/></term>
        ///         <description>Computes the
        /// first quartile value of in each subgroup.</description>
        ///     </item>
        /// </list>
        /// </overloads>
        /// <remarks>
        /// <para>
        /// The <b>FirstQuartile</b> aggregator computes the first quartile value
        /// of each subgroup.
        /// It returns
        /// <see cref="ElementType{T}.NaN"/> if one of the elements in the
        /// subgroup has the value <see cref="ElementType{T}.NaN"/>.
        /// </para>
        /// </remarks>
        public static AggregatorGroup FirstQuartile
        {
            get
            {
                if (ReferenceEquals(_firstQuartile, null))
                    Interlocked.CompareExchange(ref _firstQuartile, new QuantileImpl(0.25), null);
                return _firstQuartile;
            }
        }

        /// <summary>
        /// Gets an <see cref="AggregatorGroup"/> that computes the
        /// third quartile value of in each subgroup.
        /// </summary>
        /// <overloads>This property has the following overloads:
        /// <list type="table">
        ///     <item>
        ///         <term><see cref="Aggregators.ThirdQuartile"/></term>
        ///         <description>Computes the
        /// third quartile value of in each subgroup.</description>
        ///     </item>
        /// </list>
        /// </overloads>
        /// <remarks>
        /// <para>
        /// The <b>ThirdQuartile</b> aggregator computes the third quartile value
        /// of each subgroup.
        /// It returns
        /// <see cref="ElementType{T}.NaN"/> if one of the elements in the
        /// subgroup has the value <see cref="ElementType{T}.NaN"/>.
        /// </para>
        /// </remarks>
        public static AggregatorGroup ThirdQuartile
        {
            get
            {
                if (ReferenceEquals(_thirdQuartile, null))
                    Interlocked.CompareExchange(ref _thirdQuartile, new QuantileImpl(0.75), null);
                return _thirdQuartile;
            }
        }

        /// <summary>
        /// Creates an <see cref="AggregatorGroup"/> that computes the
        /// quantile with the specified probability in each subgroup.
        /// </summary>
        /// <param name="probability">The probability that the returned
        /// values will be higher
        /// than the values in the subgroup.</param>
        /// <returns>
        /// An <see cref="AggregatorGroup"/> that
        /// computes the quantile with the specified probability in
        /// each subgroup.
        /// </returns>
        /// <overloads>This function has the following overloads:
        /// <list type="table">
        ///     <item>
        ///         <term><see cref="Aggregators.Quantile(double)"/></term>
        ///         <description>Computes the
        /// quantile with the specified probability in each subgroup.</description>
        ///     </item>
        /// </list>
        /// </overloads>
        /// <remarks>
        /// <para>
        /// The <b>Quantile</b> aggregator computes the quantile for each subgroup
        /// at the specified probability level.
        /// It returns <see cref="ElementType{T}.NaN"/> if one of the elements in
        /// the
        /// subgroup has the value <see cref="ElementType{T}.NaN"/>.
        /// </para>
        /// </remarks>
        /// <example>
        /// <p>
        /// <b>Computing the 80th quantile of a variable by state</b>
        /// </p>
        /// <p>
        /// The following code computes the 80th quantile of students by state.
        /// We first eliminate all students with missing values for the state. This
        /// is done by making a new, shorter array of state names containing only the
        /// non-missing elements. We also have to make a new array of test scores that
        /// contains just the scores of students with valid state values.
        /// We use the same
        /// variable for the subgroup lengths and indices, which we can do if the
        /// group
        /// indices are sorted.
        /// </p>
        /// <code language="CS" source="NumericsExamples\Aggregators.cs" region="Quantile" />
        /// </example>
        public static AggregatorGroup Quantile(double probability)
        {
            // A new instance is created on every call. Unlike the cached quartiles, it is not
            // shared.
            return new QuantileImpl(probability);
        }

        /// <summary>
        /// Creates an <see cref="AggregatorGroup"/> that skips a
        /// specified number of initial elements in each subgroup.
        /// </summary>
        /// <param name="count">The number of elements to skip.</param>
        /// <returns>
        /// An <see cref="AggregatorGroup"/> that returns the first
        /// element beyond a certain number of initial elements in each
        /// subgroup.
        /// </returns>
        /// <overloads>This function has the following overloads:
        /// <list type="table">
        ///     <item>
        ///         <term><see cref="Aggregators.Skip(int)"/></term>
        ///         <description> Creates an <see cref="AggregatorGroup"/> that skips a
        /// specified number of initial elements in each subgroup.</description>
        ///     </item>
        /// </list>
        /// </overloads>
        /// <remarks>
        /// <para>
        /// If a <see cref="Skip"/> aggregator skips beyond the number of non-missing
        /// elements in a subgroup, it returns a missing value as the result
        /// for that subgroup.
        /// </para>
        /// </remarks>
        /// <example>
        /// <p>
        /// <b>Getting the second value in each subgroup</b>
        /// </p>
        /// <p> The following code computes the second case in each state.
        /// We first eliminate all cases with missing values for the state. We use
        /// the same
        /// variable for the subgroup lengths and indices, which we can do if the
        /// group
        /// indices are sorted.
        /// </p>
        /// <code language="CS" source="NumericsExamples\Aggregators.cs" region="Skip" />
        /// </example>
        public static AggregatorGroup Skip(int count)
        {
            // A negative skip count has no meaning, so it is rejected before any aggregator is
            // built. A count of 0 behaves like First.
            if (count < 0)
                throw new ArgumentOutOfRangeException("count");
            return new SkipImpl(count);
        }

        /// <summary>
        /// Gets an <see cref="AggregatorGroup{T}"/> that computes the sum of
        /// elements in each subgroup.
        /// </summary>
        /// <overloads>This property has the following overloads:
        /// <list type="table">
        ///     <item>
        ///         <term><see cref="Aggregators.Sum"/></term>
        ///         <description>Computes the sum of elements in each subgroup.</description>
        ///     </item>
        /// </list>
        /// </overloads>
        /// <remarks>
        /// <para>
        /// The <b>Sum</b> aggregator computes the sum of all
        /// non-<see cref="ElementType{T}.MissingValue"/> elements in each
        /// subgroup.
        /// If all elements in a subgroup are missing, <see cref="Sum"/>
        /// returns 0.
        /// </para>
        /// </remarks>
        public static AggregatorGroup<double> Sum
        {
            get
            {
                if (ReferenceEquals(_sum,null))
                    Interlocked.CompareExchange(ref _sum, new SumImpl(), null);
                    return _sum;
            }
        }

        /// <summary>
        /// Gets an <see cref="AggregatorGroup"/> that computes the population
        /// variance of a subgroup.
        /// </summary>
        /// <overloads>This property has the following overloads:
        /// <list type="table">
        ///     <item>
        ///         <term><see cref="Aggregators.Variance"/></term>
        ///         <description> Computes the population variance of a subgroup.</description>
        ///     </item>
        /// </list>
        /// </overloads>
        /// <seealso cref="BasicStatistics.StandardDeviation(Vector{double})">BasicStatistics.StandardDeviation method</seealso>
        /// <seealso cref="BasicStatistics.Covariance(Vector{double},Vector{double})">BasicStatistics.Covariance method</seealso>
        /// <seealso cref="BasicStatistics.Correlation(Vector{double},Vector{double})">BasicStatistics.Correlation method </seealso>
        /// <seealso cref="BasicStatistics">BasicStatistics class</seealso>
        public static AggregatorGroup<double> Variance
        {
            get
            {
                if (ReferenceEquals(_variance, null)) 
                    Interlocked.CompareExchange(ref _variance, new VarianceImpl(), null);
                return _variance;
            }
        }

        /// <summary>
        /// Gets an <see cref="AggregatorGroup"/> that computes the population
        /// standard deviation of a subgroup.
        /// </summary>
        /// <overloads>This property has the following overloads:
        /// <list type="table">
        ///     <item>
        ///         <term><see cref="Aggregators.StandardDeviation"/></term>
        ///         <description> An <see cref="AggregatorGroup"/> that computes the population
        /// standard deviation of a subgroup.</description>
        ///     </item>
        /// </list>
        /// </overloads>
        /// <seealso cref="BasicStatistics.StandardDeviation(Vector{double})">BasicStatistics.StandardDeviation method</seealso>
        /// <seealso cref="BasicStatistics.Covariance(Vector{double},Vector{double})">BasicStatistics.Covariance method</seealso>
        /// <seealso cref="BasicStatistics.Correlation(Vector{double},Vector{double})">BasicStatistics.Correlation method</seealso>
        /// <seealso cref="BasicStatistics">BasicStatistics class</seealso>
        public static AggregatorGroup<double> StandardDeviation
        {
            get
            {
                if (ReferenceEquals(_standardDeviation, null))
                {
                    Interlocked.CompareExchange(ref _standardDeviation, new StandardDeviationImpl(), null);
                }
                return _standardDeviation;
            }
        }

        /// <summary>
        /// Gets an <see cref="Aggregator2Group{T}"/> that can compute the
        /// weighted variance of a variable and its associated weights.
        /// </summary>
        /// <value>
        /// An <see cref="Aggregator2Group{T}"/> that can compute the
        /// weighted variance of a variable.
        /// </value>
        public static Aggregator2Group<double> WeightedVariance
        {
            get
            {
                if (ReferenceEquals(_weightedVariance, null))
                {
                    Interlocked.CompareExchange(ref _weightedVariance, new WeightedVarianceImpl(), null);
                }
                return _weightedVariance;
            }
        }

        /// <summary>
        /// Gets an <see cref="Aggregator2Group{T}"/> that can compute the
        /// weighted mean of a variable and its associated weights.
        /// </summary>
        /// <value>
        /// An <see cref="Aggregator2Group{T}"/> that can compute the
        /// weighted mean of a variable.
        /// </value>
        public static Aggregator2Group<double> WeightedMean
        {
            get
            {
                if (ReferenceEquals(_weightedMean, null))
                {
                    Interlocked.CompareExchange(ref _weightedMean, new WeightedMeanImpl(), null);
                }
                return _weightedMean;
            }
        }

        /// <summary>
        /// Gets an <see cref="Aggregator2Group{T}"/> that can compute the
        /// weighted standard deviation of a variable and its associated weights.
        /// </summary>
        /// <value>
        /// An <see cref="Aggregator2Group{T}"/> that can compute the
        /// weighted standard deviation of a variable.
        /// </value>
        public static Aggregator2Group<double> WeightedStandardDeviation
        {
            get
            {
                if (ReferenceEquals(_weightedStandardDeviation, null))
                {
                    Interlocked.CompareExchange(ref _weightedStandardDeviation, new WeightedStandardDeviationImpl(), null);
                }
                return _weightedStandardDeviation;
            }
        }

        /// <summary>
        /// Creates an <see cref="Aggregator2Group{T}"/> instance based on
        /// a method with two <see cref="Vector{U}"/> arguments.
        /// </summary>
        /// <typeparam name="U">The element type of the input vectors.</typeparam>
        /// <typeparam name="T">The element type of the output.</typeparam>
        /// <param name="f">A method that takes two vectors as its arguments and
        /// returns a value.</param>
        public static Aggregator2Group<T> Create<U, T>(Func<Vector<U>, Vector<U>, T> f)
        {
            // Wraps a two-vector delegate. Each call gets the paired subgroup values of both
            // variables.
            return new Aggregator2Group<T>.FunctionAggregator2Group<U>(f);
        }

        #region Correlation

        private class CorrelationImpl : Aggregator2Group<double>
        {
            public CorrelationImpl() : base("Correlation")
            {
            }

            protected override bool TrySpecialize(
                Type type, out IAggregator2<double> aggregator)
            {
                // Double, Int32, Single and Decimal have fixed specializations. Any other type
                // gets one built at run time.
                switch (Type.GetTypeCode(type))
                {
                    case TypeCode.Double:
                        aggregator = new DelegateAggregator2<double, double, Accumulators.Correlation>();
                        break;
                    case TypeCode.Int32:
                        aggregator = new DelegateAggregator2<int, double, Int32ToDoubleAccumulator2<double, Accumulators.Correlation>>();
                        break;
                    case TypeCode.Single:
                        aggregator = new DelegateAggregator2<float, double, SingleToDoubleAccumulator2<double, Accumulators.Correlation>>();
                        break;
                    case TypeCode.Decimal:
                        aggregator = new DelegateAggregator2<decimal, double, Accumulators.DecimalCorrelation>();
                        break;
                    default:
                        // For other types the accumulator and aggregator types are closed over the
                        // element type by reflection. MakeGenericType throws ArgumentException if
                        // the type does not satisfy their generic constraints, and Activator
                        // requires a public parameterless constructor.
                        Type accumulatorType = typeof (Accumulators.Correlation<>).MakeGenericType(
                            type);
                        Type aggregatorType = typeof (DelegateAggregator2<,,>).MakeGenericType(type, typeof (double),
                                                                               accumulatorType);
                        aggregator = (IAggregator2<double>) Activator.CreateInstance(aggregatorType);
                        break;
                }
                // Every branch assigns an aggregator, so this always reports success.
                return true;
            }
        }

        #endregion

        #region Count

        private class CountImpl : AggregatorGroup<double>
        {
            public CountImpl() : base("Count")
            {
            }

            /// <inheritdoc/>
            public override bool EmptyGroupsHaveValue
            {
                // Empty subgroups still get a count of 0 rather than a missing result.
                get { return true; }
            }

            protected override bool TrySpecialize(
                Type type, out IAggregator<double> aggregator)
            {
                switch (Type.GetTypeCode(type))
                {
                    case TypeCode.Int32:
                        aggregator = new CountInternal<int>();
                        break;
                    case TypeCode.Double:
                        aggregator = new CountInternal<double>();
                        break;
                    default:
                        aggregator = null;
                        return false;
                }
                return true;
            }

            private class CountInternal<A> : Aggregator<A, double>
            {
                public CountInternal()
                {
                }

                public override bool TryGetAccumulator(
                    bool canRemove, out IAccumulator<A, double> accumulator)
                {
                    accumulator = new Accumulator();
                    return true;
                }

                public override bool TryAggregate(Vector<A> values, out double result)
                {
                    // When the vector does not check for missing values, the count is just the
                    // length, without scanning the elements.
                    if (!values.Attributes.CheckForMissingValues)
                        result = values.Length;
                    else
                    {
                        int count = 0;
                        A mv = values.MissingValue;
                        for (int i = 0; i < values.Length; i++)
                        {
                            // Missing entries are found by equality with the vector's missing
                            // value.
                            if (!values.GetValue(i).Equals(mv))
                                count++;
                        }
                        result = count;
                    }
                    return true;
                }

                public override bool TryAggregate(Vector<A> values, Array1D<int> indexes,int length, out double result)
                {
                    // Without missing-value checks, every listed index counts, so the result is
                    // simply the supplied length.
                    if (!values.Attributes.CheckForMissingValues)
                        result = length;
                    else
                    {
                        int count = 0;
                        A mv = values.MissingValue;
                        for (int i = 0; i < length; i++)
                        {
                            if (!values.GetValue(indexes[i]).Equals(mv))
                                count++;
                        }
                        result = count;
                    }
                    return true;
                }

                public override bool TryAggregate(Vector<A> values, int startIndex, int endIndex, out double result)
                {
                    // The range is inclusive at both ends. For example, startIndex 3 and endIndex
                    // 7 give 5 elements.
                    if (!values.Attributes.CheckForMissingValues)
                        result = endIndex - startIndex + 1;
                    else
                    {
                        int count = 0;
                        A mv = values.MissingValue;
                        for (int i = startIndex; i <= endIndex; i++)
                        {
                            if (!values.GetValue(i).Equals(mv))
                                count++;
                        }
                        result = count;
                    }
                    return true;
                }

                #region AggregateInto

                public override Vector<double> AggregateInto(
                    Vector<A> values, int[] levels, Vector<double> result)
                {
                    // Counts start at zero, so subgroups with no non-missing rows report 0,
                    // consistent with EmptyGroupsHaveValue.
                    result.SetToZero();
                    var mv = values.MissingValue;
                    for (int i = 0; i < levels.Length; i++)
                    {
                        // This comparison runs on every row, whether or not the vector checks for
                        // missing values. Only rows equal to the missing value are left out of the
                        // count.
                        if (values.GetValue(i).Equals(mv))
                            continue;
                        int subgroupNumber = levels[i];
                        // Each level must be a valid index into result. Each non-missing row adds
                        // one to its subgroup.
                        result.SetValue(result.GetValue(subgroupNumber)+1, subgroupNumber);
                    }
                    return result;
                }

                #endregion

                private class Accumulator : IAccumulator<A, double>
                {
                    private double _count;

                    public Accumulator()
                    {
                    }

                    #region IAggregate<A,double> Members

                    public void Reset()
                    {
                        _count = 0;
                    }

                    public double CurrentValue
                    {
                        get { return _count; }
                    }

                    /// <summary>
                    /// Every added value is counted; the accumulator does not itself filter out
                    /// missing values. Remove must be paired with an earlier Add, or the count goes
                    /// wrong.
                    /// </summary>
                    public void Add(A value)
                    {
                        _count++;
                    }

                    public void Remove(A value)
                    {
                        _count--;
                    }

                    /// <summary>
                    /// A count always exists, even at zero, so the accumulator always reports a
                    /// value.
                    /// </summary>
                    public bool HasValue
                    {
                        get { return true; }
                    }

                    #endregion
                }
            }
        }

        #endregion

        #region Covariance

        private class CovarianceImpl :
            Aggregator2Group<double>
        {
            public CovarianceImpl() : base("Covariance")
            {
            }

            protected override bool TrySpecialize(
                Type type, out IAggregator2<double> aggregator)
            {
                // Only Int32, Double and Single are supported. Any other type returns false with a
                // null aggregator.
                switch (Type.GetTypeCode(type))
                {

                    case TypeCode.Int32:
                        aggregator = new DelegateAggregator2<int, double, Int32ToDoubleAccumulator2<double, Accumulators.Covariance>>();
                        break;
                    case TypeCode.Double:
                        aggregator = new DelegateAggregator2<double, double, Accumulators.Covariance>();
                        break;
                    case TypeCode.Single:
                        aggregator = new DelegateAggregator2<float, double, SingleToDoubleAccumulator2<double, Accumulators.Covariance>>();
                        break;
                    default:
                        aggregator = null;
                        return false;
                }
                return true;
            }
        }

        #endregion

        #region First

        private class FirstImpl : AggregatorGroup
        {
            public FirstImpl() : base("First")
            {
            }

            public override bool TrySpecialize(
                Type type, out IAggregator aggregator)
            {
                switch (Type.GetTypeCode(type))
                {
                    case TypeCode.Double:
                        aggregator = FirstInternal<double>.Singleton;
                        break;
                    case TypeCode.Int32:
                        aggregator = FirstInternal<int>.Singleton;
                        break;
                    default:
                        aggregator = null;
                        return false;
                }
                return true;
            }

            private class FirstInternal<A> : Aggregator<A, A>
            {
                public FirstInternal()
                {
                }

                public static readonly FirstInternal<A> Singleton = new FirstInternal<A>();

                public override bool TryAggregate(Vector<A> values, out A result)
                {
                    result = ElementType<A>.MissingValue;
                    if (!values.Attributes.CheckForMissingValues)
                    {
                        // An empty vector has no first element. The result is the vector's missing
                        // value and the method returns false.
                        if (values.Length == 0)
                        {
                            result = values.MissingValue;
                            return false;
                        }
                        result = values.GetValue(0);
                        return true;
                    }
                    // When missing values are checked, this delegates to the range overload over
                    // the whole vector, so leading missing values are skipped.
                    return TryAggregate(values, 0, values.Length - 1, out result);
                }

                public override bool TryAggregate(Vector<A> values, Array1D<int> indexes, int length, out A result)
                {
                    if (values.Attributes.CheckForMissingValues)
                    {
                        // The first index in list order whose value is not missing is returned.
                        // The indexes are not sorted, so "first" means first in the supplied
                        // order.
                        for (int i = 0; i < length; i++)
                        {
                            int index = indexes[i];
                            if (!values.IsMissing(index))
                            {
                                result = values.GetValue(index);
                                return true;
                            }
                        }
                    }
                    else if (length > 0)
                    {
                        result = values.GetValue(indexes[0]);
                        return true;
                    }
                    // This is reached when the list is empty or every listed value is missing.
                    result = values.MissingValue;
                    return false;
                }

                public override bool TryAggregate(Vector<A> values, int startIndex, int endIndex, out A result)
                {
                    if (values.Attributes.CheckForMissingValues)
                    {
                        for (int i = startIndex; i <= endIndex; i++)
                        {
                            if (!values.IsMissing(i))
                            {
                                result = values.GetValue(i);
                                return true;
                            }
                        }
                    }
                    else if (startIndex <= endIndex)
                    {
                        result = values.GetValue(startIndex);
                        return true;
                    }
                    result = values.MissingValue;
                    return false;
                }

                #region AggreateInto

                public override Vector<A> AggregateInto(Vector<A> values, int[] levels, Vector<A> result)
                {
                    A missingValue = values.MissingValue;
                    // Every subgroup starts as missing, so a subgroup with no usable row reports a
                    // missing value.
                    result.SetValue(missingValue);
                     // groupFound records which subgroups already hold their first value. Rows are
                     // scanned in order, so the earliest usable row wins. Each level must lie
                     // between 0 and result.Length - 1, or indexing this array throws.
                     var groupFound = new bool[result.Length];
                    int resultIndex = 0;
                    if (values.Attributes.CheckForMissingValues)
                    {
                        for (int i = 0; i < levels.Length; i++)
                        {
                            if (values.IsMissing(i))
                                continue;
                            int subgroupNumber = levels[i];
                            if (groupFound[subgroupNumber])
                                continue;
                            result.SetValue(values.GetValue(i), subgroupNumber);
                            groupFound[subgroupNumber] = true;
                            resultIndex++;
                            // Each subgroup is set only once, so when every subgroup has a value,
                            // no later row can change the result and the scan ends early.
                            if (resultIndex == result.Length)
                                break;
                        }
                    }
                    else
                    {
                        for (int i = 0; i < levels.Length; i++)
                        {
                            int subgroupNumber = levels[i];
                            if (groupFound[subgroupNumber])
                                continue;
                            result.SetValue(values.GetValue(i), subgroupNumber);
                            groupFound[subgroupNumber] = true;
                            resultIndex++;
                            if (resultIndex == result.Length)
                                break;
                        }
                    }
                    return result;
                }

                #endregion
            }
        }
        #endregion

        #region Skewness

        private class SkewnessImpl : AggregatorGroup<double>
        {
            private static Func<RunningMoments<double>, double> _fv1;
            private static Func<RunningMoments<double>, double> _fv3;

            public SkewnessImpl() : base("Variance")
            {
            }

            protected override bool TrySpecialize(
                Type type,
                out IAggregator<double> aggregator)
            {
                switch (Type.GetTypeCode(type))
                {
                    case TypeCode.Int32:
                        if (_fv1 == null)
                        {
                            // The delegate is cached in a static field. Concurrent first calls may
                            // each build one, but they are equivalent, so whichever is stored last
                            // is used.
                            Func<RunningMoments<double>, double> f =
                                a => a.M3*Math.Sqrt(a.Count/Elementary.Pow(a.M2, 3));
                            _fv1 = f;
                        }
                        // Integer input is handled by wrapping the double-based accumulator, so
                        // the statistics are computed in double.
                        aggregator = new DelegateAggregator<int, double, RunningMoments<double>,
                            Int32ToDoubleAccumulator<RunningMoments<double>, Accumulators.Moments>>(_fv1);
                        break;
                    case TypeCode.Double:
                        if (_fv3 == null)
                        {
                            Func<RunningMoments<double>, double> f =
                                a => a.M3*Math.Sqrt(a.Count/Elementary.Pow(a.M2, 3));
                            _fv3 = f;
                        }
                        aggregator = new DelegateAggregator<double, double, RunningMoments<double>,
                            Accumulators.Moments>(_fv3);
                        break;
                    default:
                        aggregator = null;
                        return false;
                }
                return true;
            }
        }

        #endregion

        #region Kurtosis

        private class KurtosisImpl : AggregatorGroup<double>
        {
            private static Func<RunningMoments<double>, double> _fv1;
            private static Func<RunningMoments<double>, double> _fv3;

            public KurtosisImpl() : base("Variance")
            {
            }

            protected override bool TrySpecialize(
                Type type,
                out IAggregator<double> aggregator)
            {
                switch (Type.GetTypeCode(type))
                {
                    case TypeCode.Int32:
                        if (_fv1 == null)
                        {
                            // The formula subtracts 3 at the end, so data for which the ratio
                            // O*AB/V^2 equals 3 yields 0.
                            Func<RunningMoments<double>, double> f =
                                a => a.Count*a.M4/(a.M2*a.M2) - 3;
                            _fv1 = f;
                        }
                        // As with skewness, integers reuse the double accumulator through a
                        // wrapper.
                        aggregator = new DelegateAggregator<int, double, RunningMoments<double>,
                            Int32ToDoubleAccumulator<RunningMoments<double>, Accumulators.Moments>>(_fv1);
                        break;
                    case TypeCode.Double:
                        if (_fv3 == null)
                        {
                            Func<RunningMoments<double>, double> f =
                                a => a.Count*a.M4/(a.M2*a.M2) - 3;
                            _fv3 = f;
                        }
                        aggregator = new DelegateAggregator<double, double, RunningMoments<double>,
                            Accumulators.Moments>(_fv3);
                        break;
                    default:
                        aggregator = null;
                        return false;
                }
                return true;
            }
        }
        #endregion

        #region Last

        private class LastImpl : AggregatorGroup
        {
            public LastImpl() : base("Last")
            {
            }

            public override bool TrySpecialize(
                Type type, out IAggregator aggregator)
            {
                switch (Type.GetTypeCode(type))
                {

                    case TypeCode.Int32:
                        aggregator = LastInternal<int>.Singleton;
                        break;
                    case TypeCode.Double:
                        aggregator = LastInternal<double>.Singleton;
                        break;
                    default:
                        aggregator = null;
                        return false;
                }
                return true;
            }

            private class LastInternal<A> : Aggregator<A, A>
            {
                public LastInternal()
                {
                }

                public static readonly LastInternal<A> Singleton = new LastInternal<A>();

                public override bool TryAggregate(Vector<A> values, out A result)
                {
                    result = ElementType<A>.MissingValue;
                    if (!values.Attributes.CheckForMissingValues)
                    {
                        // An empty vector has no last element, so the result is missing and the
                        // method returns false.
                        if (values.Length == 0)
                        {
                            result = values.MissingValue;
                            return false;
                        }
                        result = values.GetValue(values.Length - 1);
                        return true;
                    }
                    // With missing-value checks, this delegates to the range overload, which scans
                    // backward and skips trailing missing values.
                    return TryAggregate(values, 0, values.Length - 1, out result);
                }

                #region Array indexers

                public override bool TryAggregate(Vector<A> values, Array1D<int> indexes, int length, out A result)
                {
                    if (values.Attributes.CheckForMissingValues)
                    {
                        // The scan runs backward through the index list, so the last non-missing
                        // value in list order is returned.
                        for (int i = length - 1; i >= 0; i--)
                        {
                            int index = indexes[i];
                            if (!values.IsMissing(index))
                            {
                                result = values.GetValue(index);
                                return true;
                            }
                        }
                    }
                    else if (length > 0)
                    {
                        result = values.GetValue(indexes[length - 1]);
                        return true;
                    }
                    result = values.MissingValue;
                    return false;
                }

                #endregion

                #region Ranges

                public override bool TryAggregate(Vector<A> values, int startIndex, int endIndex, out A result)
                {
                    if (values.Attributes.CheckForMissingValues)
                    {
                        // Scanning backward from endIndex returns the last non-missing value in
                        // the inclusive range. If the range is empty or all missing, it falls
                        // through to the missing result.
                        for (int i = endIndex; i >= startIndex; i--)
                        {
                            if (!values.IsMissing(i))
                            {
                                result = values.GetValue(i);
                                return true;
                            }
                        }
                    }
                    else if (startIndex <= endIndex)
                    {
                        result = values.GetValue(endIndex);
                        return true;
                    }
                    result = values.MissingValue;
                    return false;
                }

                #endregion

                #region AggreateInto

                public override Vector<A> AggregateInto(Vector<A> values, int[] levels, Vector<A> result)
                {
                    A missingValue = values.MissingValue;
                    result.SetValue(missingValue);
                    // Same scheme as First, but rows are scanned from the end, so the last usable
                    // row of each subgroup is the one kept.
                    var groupFound = new bool[result.Length];
                    int resultIndex = 0;
                    if (values.Attributes.CheckForMissingValues)
                    {
                        for (int i = levels.Length - 1; i >= 0; i--)
                        {
                            if (values.IsMissing(i))
                                continue;
                            int subgroupNumber = levels[i];
                            if (groupFound[subgroupNumber])
                                continue;
                            result.SetValue(values.GetValue(i), subgroupNumber);
                            groupFound[subgroupNumber] = true;
                            resultIndex++;
                            // Once every subgroup is filled, the earlier rows cannot change any
                            // result, so the backward scan stops.
                            if (resultIndex == result.Length)
                                break;
                        }
                    }
                    else
                    {
                        for (int i = levels.Length - 1; i >= 0; i--)
                        {
                            int subgroupNumber = levels[i];
                            if (groupFound[subgroupNumber])
                                continue;
                            result.SetValue(values.GetValue(i), subgroupNumber);
                            groupFound[subgroupNumber] = true;
                            resultIndex++;
                            if (resultIndex == result.Length)
                                break;
                        }
                    }
                    return result;
                }
                #endregion
            }
        }

        #endregion

        #region Max
        private class MaxImpl : AggregatorGroup
        {
            private static Func<int, int, int> _fMax1;
            private static Func<float, float, float> _fMax3;

            private static int Max(int a, int b)
            {
                return Math.Max(a, b);
            }

            private static float Max(float a, float b)
            {
                return Math.Max(a, b);
            }

            public MaxImpl() : base("Max")
            {
            }

            public override bool TrySpecialize(Type type, out IAggregator aggregator)
            {
                switch (Type.GetTypeCode(type))
                {
                    case TypeCode.Double:
                        aggregator = new MaxInternal();
                        break;
                    case TypeCode.Int32:
                        if (_fMax1 == null)
                            _fMax1 = Max;
                        aggregator = new ReduceAggregator<int>(_fMax1);
                        break;
                    case TypeCode.Single:
                        if (_fMax3 == null)
                            _fMax3 = Max;
                        aggregator = new ReduceAggregator<float>(_fMax3);
                        break;
                    default:
                        // Other types keep a running maximum in a MaxAccumulator closed over the type.
                        Type aggregatorType = typeof(DelegateAggregator<,,>).MakeGenericType(type, type,
                            typeof(MaxAccumulator<>).MakeGenericType(type));
                        aggregator = (IAggregator)Activator.CreateInstance(aggregatorType);
                        break;
                }
                return true;
            }

            #region Scalars

            private class MaxInternal : Aggregator<double, double>
            {
                public override bool SupportsDirectAggregation
                {
                    get { return true; }
                }

                public override bool TryAggregate(Vector<double> values, out double result)
                {
                    // Missing values are skipped; with none left the result is NaN.
                    result = double.NaN;
                    bool found = false;
                    for (int i = 0; i < values.Length; i++)
                    {
                        if (values.IsMissing(i))
                            continue;
                        result = found ? Elementary.Max(result, values[i]) : values[i];
                        found = true;
                    }
                    return found;
                }

                #region Vectors

                public override Vector<double> AggregateInto(Vector<double> values, int[] levels, Vector<double> result)
                {
                    // Every subgroup starts as NaN, so a subgroup with no rows, or only missing
                    // rows, reports NaN. A subgroup's first row replaces the NaN, and the later rows are
                    // folded in with Elementary.Max.
                    result.SetValue(double.NaN);

                    if (values.Attributes.CheckForMissingValues)
                    {
                        for (int i = 0; i < levels.Length; i++)
                        {
                            if (values.IsMissing(i))
                                continue;
                            // Each level must be a valid index into result.
                            double value = values[i];
                            int subgroupIndex = levels[i];
                            result[subgroupIndex] = double.IsNaN(result[subgroupIndex]) ? value : Elementary.Max(result[subgroupIndex],
                                                                   value);
                        }
                    }
                    else
                    {
                        for (int i = 0; i < levels.Length; i++)
                        {
                            double value = values[i];
                            int subgroupIndex = levels[i];
                            result[subgroupIndex] = double.IsNaN(result[subgroupIndex]) ? value : Elementary.Max(result[subgroupIndex],
                                                                   value);
                        }
                    }
                    return result;
                }

                #endregion
            }

            #endregion

            #region Max Accumulator

            /// <summary>
            /// The first Add stores the value and sets _hasValue, so later comparisons never
            /// involve an uninitialized default of A.
            /// </summary>
            private struct MaxAccumulator<A> : IAccumulator<A, A>
            {
                private bool _hasValue;
                private A _maxValue;

                #region IAggregate<A> Members

                public void Reset()
                {
                    // Reset only clears the flag. The stale _maxValue is overwritten by the next
                    // Add, so it is never read.
                    _hasValue = false;
                }

                public A CurrentValue
                {
                    get
                    {
                        if (_hasValue)
                            return _maxValue;
                        // Before any Add, the accumulator reports the element type's missing value
                        // rather than a default such as 0.
                        return ElementType<A>.MissingValue;
                    }
                }

                public void Add(A value)
                {
                    if (!_hasValue)
                    {
                        _maxValue = value;
                        _hasValue = true;
                    }
                    else
                        _maxValue = Operations<A>.Max(value, _maxValue);
                }

                /// <summary>
                /// A running maximum cannot forget a value once it is removed, so removal is not
                /// supported. Any use that needs Remove must use another path.
                /// </summary>
                public void Remove(A value)
                {
                    throw new NotSupportedException();
                }

                public bool HasValue
                {
                    get { return _hasValue; }
                }

                #endregion
            }

            #endregion
        }

        #endregion

        #region Mean

        private class MeanImpl : AggregatorGroup<double>
        {
            public MeanImpl() : base("Mean")
            {
            }

            protected override bool TrySpecialize(
                Type type, out IAggregator<double> aggregator)
            {
                switch (Type.GetTypeCode(type))
                {
                    case TypeCode.Double:
                        aggregator = new DoubleImpl();
                        break;
                    case TypeCode.Single:
                        aggregator = new SingleImpl();
                        break;
                    case TypeCode.Int32:
                        aggregator = new Int32Impl();
                        break;
                    case TypeCode.Decimal:
                        aggregator = new DecimalImpl();
                        break;
                    default:
                        aggregator = null;
                        return false;
                }
                return true;
            }

            #region MeanAccumulator

            private struct MeanAccumulator :
                IAccumulator<double, double>
            {
                private int _count;
                private double _sum;

                #region IAccumulator<double,double> Members

                public void Reset()
                {
                    _count = 0;
                    _sum = 0;
                }

                public double CurrentValue
                {
                    // With no values added, this is 0/0, which gives NaN for double. Callers
                    // should consult HasValue first.
                    get { return _sum/_count; }
                }

                public void Add(double value)
                {
                    _count++;
                    _sum += value;
                }

                /// <summary>
                /// Remove undoes one Add. It must be given a value that was previously added, or
                /// the count and sum no longer describe any real set of values.
                /// </summary>
                public void Remove(double value)
                {
                    _count--;
                    _sum -= value;
                }

                public bool HasValue
                {
                    // The accumulator holds a value only after at least one Add that has not been
                    // undone by a Remove.
                    get { return _count > 0; }
                }

                #endregion
            }

            #endregion

            #region Specialized aggregators

            private class DoubleImpl : Aggregator<double, double>
            {
                public DoubleImpl()
                {
                }

                public override bool TryGetAccumulator(bool canRemove, out IAccumulator<double, double> accumulator)
                {
                    // MeanAccumulator is a struct, so default(...) yields a zeroed accumulator
                    // that is boxed when assigned to the interface. Each call therefore hands out
                    // independent state.
                    accumulator = default(MeanAccumulator);
                    return true;
                }

                public override bool TryAggregate(Vector<double> values, out double result)
                {
                    // Missing values are skipped; with none left there is no mean.
                    var accumulator = default(MeanAccumulator);
                    accumulator.Reset();
                    for (int i = 0; i < values.Length; i++)
                        if (!values.IsMissing(i))
                            accumulator.Add(values[i]);
                    result = accumulator.CurrentValue;
                    return accumulator.HasValue;
                }
            }

            private class SingleImpl : Aggregator<float, double>
            {
                public SingleImpl()
                {
                }

                public override bool TryAggregate(Vector<float> values, out double result)
                {
                    // The sum is cast to double before dividing, so the mean is computed in double
                    // precision rather than in the element type.
                    result = (double) values.Sum()/values.Length;
                    return true;
                }
            }

            private class Int32Impl : Aggregator<int, double>
            {
                public Int32Impl()
                {
                }

                public override bool TryGetAccumulator(bool canRemove, out IAccumulator<int, double> accumulator)
                {
                    // The integer path wraps the double mean accumulator, so integer inputs are
                    // averaged in double.
                    accumulator = default(Int32ToDoubleAccumulator<double, MeanAccumulator>);
                    return true;
                }

                public override bool TryAggregate(Vector<int> values, out double result)
                {
                    // Without missing-value checks the integers are summed and divided by the full
                    // length. The cast to double happens before the division, so the mean keeps
                    // its fraction.
                    if (!values.Attributes.CheckForMissingValues)
                        result = (double) values.Sum()/values.Length;
                    else
                    {
                        return TryAggregate(values, 0, values.Length - 1, out result);
                    }
                    // An empty vector gives 0/0 = NaN, which makes this return false.
                    return !Elementary.IsNaN(result);
                }

                public override bool TryAggregate(Vector<int> values, Array1D<int> indexes, int length, out double result)
                {
                    int itemCount;
                    int i = 0;
                    while (i < length)
                    {
                        if (values.IsMissing(indexes[i]))
                            i++;
                        else
                            break;
                    }
                    // All entries in the index list are missing, so there is no mean. The result
                    // is NaN and the method returns false.
                    if (i == length)
                    {
                        result = double.NaN;
                        return false;
                    }

                    // We got our first non-missing value. Now add the rest.
                    itemCount = 1;
                    // The first non-missing value starts both the sum and the count. The loop
                    // below then adds only non-missing values, so itemCount always matches the
                    // number of terms in sum.
                    double sum = values[indexes[i++]];
                    while (i < length)
                    {
                        int index = indexes[i];
                        if (!values.IsMissing(index))
                        {
                            itemCount++;
                            sum += values.GetValue(index);
                        }
                        i++;
                    }
                    // itemCount is at least 1 here, so this division is always defined.
                    result = sum/itemCount;
                    return true;
                }
            }

            private class DecimalImpl : Aggregator<decimal, double>
            {
                #region Constructors

                public DecimalImpl()
                {
                }

                #endregion

                #region Implementation of Aggregator<decimal,double>

                public override bool TryGetAccumulator(bool canRemove, out IAccumulator<decimal, double> accumulator)
                {
                    // The decimal path also ends in the double mean accumulator.
                    accumulator = default(DecimalToDoubleAccumulator<double, MeanAccumulator>);
                    return true;
                }

                public override bool TryAggregate(Vector<decimal> values, out double result)
                {
                    // When missing values are not checked, the whole vector is summed as decimal
                    // and divided once by its length. A zero length makes the division yield NaN,
                    // which the check below turns into false.
                    if (!values.Attributes.CheckForMissingValues)
                        result = (double) values.Sum()/values.Length;
                    else
                    {
                        // Missing values may be present, so this delegates to the range overload
                        // over the whole vector, from 0 to Length - 1.
                        return TryAggregate(values, 0, values.Length - 1, out result);
                    }
                    // A NaN result, for example 0/0 from an empty vector, is reported as failure
                    // rather than as a value.
                    return !Elementary.IsNaN(result);
                }

                public override bool TryAggregate(Vector<decimal> values, Array1D<int> indexes, int length,
                                                  out double result)
                {
                    int itemCount;
                    int i = 0;
                    while (i < length)
                    {
                        if (values.IsMissing(indexes[i]))
                            i++;
                        else
                            break;
                    }
                    // Every index points at a missing value, so there is nothing to average. The
                    // result is NaN and the method returns false.
                    if (i == length)
                    {
                        result = double.NaN;
                        return false;
                    }

                    // We got our first non-missing value. Now add the rest.
                    itemCount = 1;
                    // The first non-missing value seeds the running mean with a count of 1, so the
                    // update formula below never divides by zero.
                    double sum = (double) values[indexes[i++]];
                    while (i < length)
                    {
                        int index = indexes[i];
                        if (!values.IsMissing(index))
                        {
                            itemCount++;
                            double nextValue = (double) values.GetValue(index);
                            // Running mean: each new value is folded into the previous mean,
                            // weighted by the number of values seen so far. For the values 2, 4, 9
                            // the mean goes 2, then (4 + 1*2)/2 = 3, then (9 + 2*3)/3 = 5. The
                            // result is the same as sum/count, but the total itself is never held.
                            sum = (nextValue + (itemCount - 1)*sum)/itemCount;
                        }
                        i++;
                    }
                    result = sum;
                    return true;
                }

                #endregion
            }

            #endregion
        }

        #endregion

        #region Min

        private class MinImpl : AggregatorGroup
        {
            private static Func<int, int, int> _fMin1;
            private static Func<float, float, float> _fMin3;

            private static int Min(int a, int b)
            {
                return Math.Min(a, b);
            }

            private static float Min(float a, float b)
            {
                return Math.Min(a, b);
            }

            public MinImpl() : base("Min")
            {
            }

            public override bool TrySpecialize(Type type, out IAggregator aggregator)
            {
                switch (Type.GetTypeCode(type))
                {
                    case TypeCode.Double:
                        aggregator = new MinInternal();
                        break;
                    case TypeCode.Int32:
                        if (_fMin1 == null)
                            _fMin1 = Min;
                        aggregator = new ReduceAggregator<int>(_fMin1);
                        break;
                    case TypeCode.Single:
                        if (_fMin3 == null)
                            _fMin3 = Min;
                        aggregator = new ReduceAggregator<float>(_fMin3);
                        break;
                    default:
                        // Other types keep a running minimum in a MinAccumulator closed over the type.
                        Type aggregatorType = typeof(DelegateAggregator<,,>).MakeGenericType(type, type,
                            typeof(MinAccumulator<>).MakeGenericType(type));
                        aggregator = (IAggregator)Activator.CreateInstance(aggregatorType);
                        break;
                }
                return true;
            }

            #region Scalars

            private class MinInternal : Aggregator<double, double>
            {
                public override bool SupportsDirectAggregation
                {
                    get { return true; }
                }

                public override bool TryAggregate(Vector<double> values, out double result)
                {
                    // Missing values are skipped; with none left the result is NaN.
                    result = double.NaN;
                    bool found = false;
                    for (int i = 0; i < values.Length; i++)
                    {
                        if (values.IsMissing(i))
                            continue;
                        result = found ? Elementary.Min(result, values[i]) : values[i];
                        found = true;
                    }
                    return found;
                }

                #region Vectors

                public override Vector<double> AggregateInto(Vector<double> values, int[] levels, Vector<double> result)
                {
                    // Initialize the result vector. If a subgroup doesn't
                    // have any valid values, we return NaN.
                    result.SetValue(double.NaN);

                    if (values.Attributes.CheckForMissingValues)
                    {
                        for (int i = 0; i < levels.Length; i++)
                        {
                            // Skip missing values in the original.
                            if (values.IsMissing(i))
                                continue;
                            double value = values[i];
                            int subgroupIndex = levels[i];
                            // Each level must be a valid index into result.
                            result[subgroupIndex] = double.IsNaN(result[subgroupIndex]) ? value : Elementary.Min(result[subgroupIndex],
                                                                   value);
                        }
                    }
                    else
                    {
                        for (int i = 0; i < levels.Length; i++)
                        {
                            double value = values[i];
                            int subgroupIndex = levels[i];
                            result[subgroupIndex] = double.IsNaN(result[subgroupIndex]) ? value : Elementary.Min(result[subgroupIndex],
                                                                   value);
                        }
                    }
                    return result;
                }

                #endregion
            }

            #endregion

            #region Min Accumulator

            /// <summary>
            /// Mirrors MaxAccumulator. The first Add initializes _minValue, and Remove is
            /// unsupported because a running minimum cannot be undone.
            /// </summary>
            private struct MinAccumulator<A> : IAccumulator<A, A>
            {
                private bool _hasValue;
                private A _minValue;

                #region IAggregate<A> Members

                public void Reset()
                {
                    _hasValue = false;
                }

                public A CurrentValue
                {
                    get
                    {
                        if (_hasValue)
                            return _minValue;
                        // With nothing added, the result is the element type's missing value.
                        return ElementType<A>.MissingValue;
                    }
                }

                public void Add(A value)
                {
                    if (!_hasValue)
                    {
                        _minValue = value;
                        _hasValue = true;
                    }
                    else
                        _minValue = Operations<A>.Min(value, _minValue);
                }

                /// <summary>
                /// Removing a value cannot restore the earlier minimum, so this throws.
                /// </summary>
                public void Remove(A value)
                {
                    throw new NotSupportedException();
                }

                public bool HasValue
                {
                    get { return _hasValue; }
                }

                #endregion
            }

            #endregion
        }

        #endregion

        #region Median

        private class QuantileImpl : AggregatorGroup
        {
            private double _probability;

            /// <summary>
            /// All instances share this name, whatever the probability. The probability itself is
            /// stored separately and passed to each specialization.
            /// </summary>
            public QuantileImpl(double probability) : base("Median")
            {
                _probability = probability;
            }

            /// <summary>
            /// Double and Int32 both produce a double result. DateTime keeps DateTime as its result
            /// type.
            /// </summary>
            public override bool TrySpecialize(Type type, out IAggregator aggregator)
            {
                switch (Type.GetTypeCode(type))
                {
                    case TypeCode.Double:
                        aggregator = new DoubleImpl(_probability);
                        break;
                    case TypeCode.Int32:
                        aggregator = new Int32Impl(_probability);
                        break;
                    case TypeCode.DateTime:
                        aggregator = new DateTimeImpl(_probability);
                        break;
                    default:
                        // For unsupported element types the aggregator is NullAggregator<double>.Instance and the
                        // method returns false.
                        aggregator = NullAggregator<double>.Instance;
                        return false;
                }
                return true;
            }

            #region DoubleImpl

            private class DoubleImpl : Aggregator<double, double>
            {
                private double _probability;

                public DoubleImpl(double probability)
                {
                    _probability = probability;
                }

                public override bool TryAggregate(Vector<double> values, out double result)
                {
                    // An empty vector has no quantile, so the result is NaN and the method returns
                    // false.
                    if (values.Length==0)
                    {
                        result = double.NaN;
                        return false;
                    }
                    // The vector is passed as an IList<double> together with the stored
                    // probability. Median, FirstQuartile and ThirdQuartile are this aggregator
                    // with 0.5, 0.25 and 0.75.
                    result = Quantiles.Quantile((IList<double>) values, _probability);
                    return true;
                }

            }

            #endregion

            #region Int32Impl

            private class Int32Impl : Aggregator<int, double>
            {
                private double _probability;

                public Int32Impl(double probability)
                {
                    _probability = probability;
                }

                public override bool TryAggregate(Vector<int> values, out double result)
                {
                    // An empty integer vector likewise yields NaN and false.
                    if (values.Length == 0)
                    {
                        result = double.NaN;
                        return false;
                    }
                    result = Quantiles.Quantile((IList<int>) values, _probability);
                    return true;
                }

            }

            #endregion

            #region DateTimeImpl

            private class DateTimeImpl : Aggregator<DateTime, DateTime>
            {
                private double _probability;

                public DateTimeImpl(double probability)
                {
                    _probability = probability;
                }

                public override bool TryAggregate(Vector<DateTime> values, out DateTime result)
                {
                    // An empty vector yields the DateTime missing value and false.
                    if (values.Length == 0)
                    {
                        result = ElementType<DateTime>.MissingValue;
                        return false;
                    }
                    result = Quantiles.Quantile((IList<DateTime>) values, _probability);
                    return true;
                }
            }

            #endregion

        }

        #endregion

        #region Skip

        private class SkipImpl : AggregatorGroup
        {
            private int _skipCount;

            /// <summary>
            /// The name includes the count, so aggregators with different skip counts are
            /// distinguishable by name.
            /// </summary>
            public SkipImpl(int skipCount) : base(string.Format("Skip({0})", skipCount))
            {
                _skipCount = skipCount;
            }

            public override bool TrySpecialize(Type type, out IAggregator aggregator)
            {
                switch (Type.GetTypeCode(type))
                {

                    case TypeCode.Int32:
                        aggregator = new SkipInternal<int>(_skipCount);
                        break;
                    case TypeCode.Double:
                        aggregator = new SkipInternal<double>(_skipCount);
                        break;
                    default:
                        aggregator = null;
                        return false;
                }
                return true;
            }

            private class SkipInternal<A> : Aggregator<A, A>
            {
                private int _skipCount;

                public SkipInternal(int skipCount)
                {
                    _skipCount = skipCount;
                }

                #region Methods

                public override bool TryAggregate(Vector<A> values, out A result)
                {
                    result = ElementType<A>.MissingValue;
                    if (!values.Attributes.CheckForMissingValues)
                    {
                        // A vector of length _skipCount or less has no element beyond the skipped
                        // ones, so the result is missing and the method returns false.
                        if (values.Length <= _skipCount)
                        {
                            result = values.MissingValue;
                            return false;
                        }
                        result = values.GetValue(_skipCount);
                        return true;
                    }
                    // When missing values must be checked, this defers to the range overload over
                    // the whole vector.
                    return TryAggregate(values, 0, values.Length - 1, out result);
                }

                #endregion

                #region Array Indexers

                public override bool TryAggregate(Vector<A> values, Array1D<int> indexes, int length, out A result)
                {
                    int validCount = 0;
                    if (values.Attributes.CheckForMissingValues)
                    {
                        for (int i = 0; i < length; i++)
                        {
                            int index = indexes[i];
                            if (!values.IsMissing(index))
                            {
                                // Only non-missing values advance validCount, so the skip counts
                                // usable values, not positions.
                                if (validCount == _skipCount)
                                {
                                    result = values.GetValue(index);
                                    return true;
                                }
                                validCount++;
                            }
                        }
                    }
                    else
                    {
                        // Without missing-value checks, the element is the (_skipCount+1)-th index
                        // in the list, provided the list is long enough.
                        if (length > _skipCount)
                        {
                            result = values.GetValue(indexes[_skipCount]);
                            return true;
                        }
                    }
                    result = values.MissingValue;
                    return false;
                }

                #endregion

                #region Ranges

                public override bool TryAggregate(Vector<A> values, int startIndex, int endIndex, out A result)
                {
                    if (values.Attributes.CheckForMissingValues)
                    {
                        int validCount = 0;
                        for (int i = startIndex; i <= endIndex; i++)
                        {
                            if (!values.IsMissing(i))
                            {
                                if (validCount == _skipCount)
                                {
                                    result = values.GetValue(i);
                                    return true;
                                }
                                validCount++;
                            }
                        }
                    }
                    else
                    {
                        // With no missing values, the element sits at a fixed offset from the
                        // start of the range. For the range 3..7 and Skip(2), that is index 5. A
                        // range shorter than _skipCount + 1 yields missing.
                        if (startIndex + _skipCount <= endIndex)
                        {
                            result = values.GetValue(startIndex + _skipCount);
                            return true;
                        }
                    }
                    result = values.MissingValue;
                    return false;
                }

                #endregion

                #region AggreateInto

                public override Vector<A> AggregateInto(Vector<A> values, int[] levels, Vector<A> result)
                {
                    A missingValue = values.MissingValue;
                    // Every subgroup starts as missing. A subgroup with _skipCount or fewer usable
                    // rows keeps that missing value.
                    result.SetValue(missingValue);
                    // count[g] is the number of non-missing values seen so far in subgroup g. The
                    // value whose position equals _skipCount becomes the result. With Skip(1) and
                    // levels 0,0,1,0, subgroup 0 takes the value at row 1, while subgroup 1 has
                    // only one row and stays missing.
                    int[] count = new int[result.Length];
                    int resultIndex = 0;
                    if (values.Attributes.CheckForMissingValues)
                    {
                        for (int i = 0; i < levels.Length; i++)
                        {
                            if (values.IsMissing(i))
                                continue;
                            int subgroupNumber = levels[i];
                            int subgroupCount = count[subgroupNumber];
                            if (subgroupCount == _skipCount)
                            {
                                result.SetValue(values.GetValue(i), subgroupNumber);
                                resultIndex++;
                                // Each subgroup is filled at most once, because its count moves
                                // past _skipCount right after filling. Once the number filled
                                // equals the number of subgroups, the rest of the rows cannot
                                // change anything, so the loop stops.
                                if (resultIndex == result.Length)
                                    break;
                            }                                
                            // The count is incremented even after the subgroup has been filled, so
                            // the equality test above never matches that subgroup again.
                            count[subgroupNumber]++;
                        }
                    }
                    else
                    {
                        for (int i = 0; i < levels.Length; i++)
                        {
                            int subgroupNumber = levels[i];
                            int subgroupCount = count[subgroupNumber];
                            if (subgroupCount == _skipCount)
                            {
                                result.SetValue(values.GetValue(i), subgroupNumber);
                                resultIndex++;
                                if (resultIndex == result.Length)
                                    break;
                            }
                            count[subgroupNumber]++;
                        }
                    }
                    return result;
                }

                #endregion
            }
        }

        #endregion
        #region Sum

        private class SumImpl : AggregatorGroup<double>
        {
            public SumImpl() : base("Sum")
            {
            }

            /// <inheritdoc/>
            public override bool EmptyGroupsHaveValue
            {
                // An empty subgroup sums to 0 rather than being missing.
                get { return true; }
            }

            protected override bool TrySpecialize(
                Type type, out IAggregator<double> aggregator)
            {
                switch (Type.GetTypeCode(type))
                {
                    case TypeCode.Double:
                        aggregator = new DoubleAccumulator();
                        break;
                    case TypeCode.Single:
                        aggregator = new Single2Accumulator();
                        break;
                    case TypeCode.Int32:
                        aggregator = new Int32Accumulator();
                        break;
                    default:
                        aggregator = null;
                        return false;
                }
                return true;
            }

            #region Specialized accumulators

            private class DoubleAccumulator : Aggregator<double, double>
            {
                public override bool TryGetAccumulator(bool canRemove, out IAccumulator<double, double> accumulator)
                {
                    accumulator = new SkippableDoubleAccumulator();
                    return true;
                }

                public override bool TryAggregate(Vector<double> values, out double result)
                {
                    // The whole-vector path relies on the vector's own Sum.
                    result = values.Sum();
                    return true;
                }

                public override bool TryAggregate(Vector<double> values, Array1D<int> indexes, int length, out double result)
                {
                    int i = 0;
                    while (i < length)
                    {
                        if (values.IsMissing(indexes[i]))
                            i++;
                        else
                            break;
                    }
                    // When every listed value is missing, the sum of nothing is 0. This counts as
                    // success, unlike Mean.
                    if (i == length)
                    {
                        result = 0;
                        return true;
                    }

                    // We got our first non-missing value. Now add the rest.
                    double sum = values[indexes[i++]];
                    if (values.Attributes.CheckForMissingValues)
                    {
                        while (i < length)
                        {
                            int index = indexes[i];
                            if (!values.IsMissing(index))
                                sum += values.GetValue(index);
                            i++;
                        }
                    }
                    else
                    {
                        while (i < length)
                        {
                            int index = indexes[i];
                            sum += values.GetValue(index);
                            i++;
                        }
                    }
                    result = sum;
                    return true;
                }

                public override bool TryAggregate(Vector<double> values, int startIndex, int endIndex, out double result)
                {
                    int i = startIndex;
                    while (i <= endIndex)
                    {
                        if (values.IsMissing(i))
                            i++;
                        else
                            break;
                    }
                    // If the whole inclusive range is missing or empty, the sum is 0 and the
                    // method still succeeds.
                    if (i > endIndex)
                    {
                        result = 0;
                        return true;
                    }
                    double sum = values[i++];
                    while (i <= endIndex)
                    {
                        if (!values.IsMissing(i))
                            sum += values.GetValue(i);
                        i++;
                    }
                    result = sum;
                    return true;
                }

                #region AggregateInto

                public override Vector<double> AggregateInto(Vector<double> values, int[] levels, Vector<double> result)
                {
                    // Sums start at zero, so subgroups with no usable rows report 0.
                    result.SetToZero();
                    if (values.Attributes.CheckForMissingValues)
                    {
                        for (int i = 0; i < levels.Length; i++)
                        {
                            if (values.IsMissing(i))
                                continue;
                            double value = values[i];
                            int subgroupIndex = levels[i];
                            result[subgroupIndex] += value;
                        }
                    }
                    else
                    {
                        for (int i = 0; i < levels.Length; i++)
                        {
                            double value = values[i];
                            int subgroupIndex = levels[i];
                            result[subgroupIndex] += value;
                        }
                    }
                    return result;
                }

                #endregion

                private class SkippableDoubleAccumulator : IAccumulator<double, double>
                {
                    /// <summary>
                    /// The sum starts at zero, and HasValue is always true, so an accumulator with
                    /// nothing added reports 0.
                    /// </summary>
                    double sum = 0;

                    #region IAccumulator<double,double> Members

                    public void Reset()
                    {
                        sum = 0;
                    }

                    public double CurrentValue
                    {
                        get { return sum; }
                    }

                    public void Add(double value)
                    {
                        sum += value;
                    }

                    /// <summary>
                    /// Remove subtracts a value that was added before, so the accumulator can
                    /// follow a moving window.
                    /// </summary>
                    public void Remove(double value)
                    {
                        sum -= value;
                    }

                    public bool HasValue
                    {
                        get { return true; }
                    }

                    #endregion
                }
            }

            private class Single2Accumulator : Aggregator<float, double>
            {
                public override bool TryAggregate(Vector<float> values, out double result)
                {
                    // The float whole-vector sum delegates to the range overload over all
                    // elements.
                    return TryAggregate(values, 0, values.Length - 1, out result);
                }

            }
            private class Int32Accumulator : Aggregator<int, double>
            {
                public override bool TryGetAccumulator(bool canRemove, out IAccumulator<int, double> accumulator)
                {
                    accumulator = new SkippableIntAccumulator();
                    return true;
                }

                public override bool TryAggregate(Vector<int> values, out double result)
                {
                    // The whole-vector case reuses the range overload from 0 to Length - 1. An
                    // empty vector gives an empty range and a sum of 0.
                    return TryAggregate(values, 0, values.Length - 1, out result);
                }

                public override bool TryAggregate(Vector<int> values, Array1D<int> indexes, int length, out double result)
                {
                    int i = 0;
                    while (i < length)
                    {
                        if (values.IsMissing(indexes[i]))
                            i++;
                        else
                            break;
                    }
                    if (i == length)
                    {
                        result = 0;
                        return true;
                    }
                    // Integer values are accumulated in a double, so summing many large Int32
                    // values does not wrap around at the Int32 limit.
                    double sum = values[indexes[i++]];
                    while (i < length)
                    {
                        int index = indexes[i];
                        if (!values.IsMissing(index))
                            sum += values.GetValue(index);
                        i++;
                    }
                    result = sum;
                    return true;
                }

                public override bool TryAggregate(Vector<int> values, int startIndex, int endIndex, out double result)
                {
                    int i = startIndex;
                    while (i <= endIndex)
                    {
                        if (values.IsMissing(i))
                            i++;
                        else
                            break;
                    }
                    if (i > endIndex)
                    {
                        result = 0;
                        return true;
                    }
                    // The range is inclusive, so endIndex itself is added.
                    double sum = values[i++];
                    while (i <= endIndex)
                    {
                        if (!values.IsMissing(i))
                            sum += values.GetValue(i);
                        i++;
                    }
                    result = sum;
                    return true;
                }

                #region AggregateInto

                public override Vector<double> AggregateInto(Vector<int> values, int[] levels, Vector<double> result)
                {
                    result.SetToZero();
                    if (values.Attributes.CheckForMissingValues)
                    {
                        // Integer values are added into a double result, one subgroup per level
                        // entry.
                        for (int i = 0; i < levels.Length; i++)
                        {
                            if (values.IsMissing(i))
                                continue;
                            double value = values[i];
                            int subgroupIndex = levels[i];
                            result[subgroupIndex] += value;
                        }
                    }
                    else
                    {
                        for (int i = 0; i < levels.Length; i++)
                        {
                            double value = values[i];
                            int subgroupIndex = levels[i];
                            result[subgroupIndex] += value;
                        }
                    }
                    return result;
                }

                #endregion

                private class SkippableIntAccumulator : IAccumulator<int, double>
                {
                    /// <summary>
                    /// Despite its name, this field holds the running sum of the added integers,
                    /// kept as a double.
                    /// </summary>
                    double count = 0;

                    #region IAccumulator<int,double> Members

                    public void Reset()
                    {
                        count = 0;
                    }

                    public double CurrentValue
                    {
                        get { return count; }
                    }

                    public void Add(int value)
                    {
                        count += value;
                    }

                    public void Remove(int value)
                    {
                        count -= value;
                    }

                    public bool HasValue
                    {
                        get { return true; }
                    }

                    #endregion
                }
            }

            #endregion
        }

        #endregion

        #region StandardDeviation

        private class StandardDeviationImpl : AggregatorGroup<double>
        {
            private static Func<double, double> _fd1;
            private static Func<double, double> _fd2;
            private static Func<double, double> _fd3;
            private static Func<double, double> _fd4;

            public StandardDeviationImpl() : base("Variance")
            {
            }

            protected override bool TrySpecialize(
                Type type, out IAggregator<double> aggregator)
            {
                switch (Type.GetTypeCode(type))
                {
                    case TypeCode.Double:
                        if (_fd1 == null)
                        {
                            // The standard deviation is the square root of the value produced by
                            // the variance accumulator. The delegate is built once and then kept
                            // in a static field.
                            Func<double, double> f = z => Math.Sqrt(z);
                            _fd1 = f;
                        }
                        aggregator = new DelegateAggregator<double, double, Accumulators.Variance>(_fd1);
                        break;
                    case TypeCode.Int32:
                        if (_fd2 == null)
                        {
                            Func<double, double> f = z => Math.Sqrt(z);
                            _fd2 = f;
                        }
                        aggregator = new DelegateAggregator<int, double, Int32ToDoubleAccumulator<double, Accumulators.Variance>>(_fd2);
                        break;
                    case TypeCode.Single:
                        if (_fd3 == null)
                        {
                            Func<double, double> f = z => Math.Sqrt(z);
                            _fd3 = f;
                        }
                        aggregator = new DelegateAggregator<float, double, SingleToDoubleAccumulator<double, Accumulators.Variance>>(_fd3);
                        break;
                    case TypeCode.Decimal:
                        if (_fd4 == null)
                        {
                            // The cast to double is redundant here, because z is already a double.
                            Func<double, double> f = z => Math.Sqrt((double) z);
                            _fd4 = f;
                        }
                        aggregator = new DelegateAggregator<decimal, double,
                            Accumulators.DecimalVariance>(_fd4);
                        break;
                    default:
                        // For other types a square-root delegate is built with expression trees:
                        // the parameter is converted to double and passed to Math.Sqrt. The
                        // delegate is then compiled and given to the constructor of the reflected
                        // aggregator type.
                        Type typeAccum = typeof(Accumulators.Variance<>).MakeGenericType(type);
                        Type aggregatorType = typeof(DelegateAggregator<,,>)
                            .MakeGenericType(type, typeof(double), typeAccum);

                        ParameterExpression x
                            = Expression.Parameter(type, "z");
                        // Math has a single Sqrt overload, taking a double, so looking it up by
                        // name is unambiguous.
                        MethodInfo met = typeof(Math).GetMethod("Sqrt");

                        MethodCallExpression sqrtCall =
                            Expression.Call(met, Expression.Convert(x, typeof(double)));
                        LambdaExpression lambda =
                            Expression.Lambda(sqrtCall, new ParameterExpression[] {x});
                        // The compiled delegate is handed to the aggregator constructor.
                        // Compilation happens on every call that reaches this branch, because the
                        // result is not cached.
                        aggregator = (IAggregator<double>) Activator.CreateInstance(aggregatorType,
                                                                                        new object[] {lambda.Compile()});
                        break;
                }
                return true;
            }
        }
        
        #endregion

        #region Variance

        private class VarianceImpl : AggregatorGroup<double>
        {
            public VarianceImpl() : base("Variance")
            {
            }

            protected override bool TrySpecialize(
                Type type, out IAggregator<double> aggregator)
            {
                switch (Type.GetTypeCode(type))
                {
                    case TypeCode.Int32:
                        // Int32 and Single are wrapped around the double variance accumulator, so
                        // their variance is computed in double.
                        aggregator = new DelegateAggregator<int, double, Int32ToDoubleAccumulator<double, Accumulators.Variance>>();
                        break;
                    case TypeCode.Double:
                        aggregator = new DelegateAggregator<double, double, Accumulators.Variance>();
                        break;
                    case TypeCode.Single:
                        aggregator = new DelegateAggregator<float, double, SingleToDoubleAccumulator<double, Accumulators.Variance>>();
                        break;
                    default:
                        // Types without a specialization return false with a null aggregator.
                        aggregator = null;
                        return false;
                }
                return true;
            }
        }

        #endregion

        #region Weighted Variance

        private class WeightedVarianceImpl : Aggregator2Group<double>
        {
            public WeightedVarianceImpl() : base("Weighted variance")
            {
            }

            #region Specialized aggregators

            protected override bool TrySpecialize(Type type, out IAggregator2<double> aggregator)
            {
                switch (Type.GetTypeCode(type))
                {
                    case TypeCode.Double:
                        // Int32 and Single inputs are adapted onto the double accumulator.
                        aggregator = new DelegateAggregator2<double, double, Accumulators.WeightedVariance>();
                        break;
                    case TypeCode.Int32:
                        aggregator = new DelegateAggregator2<int, double, Int32ToDoubleAccumulator2<double, Accumulators.WeightedVariance>>();
                        break;
                    case TypeCode.Single:
                        aggregator = new DelegateAggregator2<float, double, SingleToDoubleAccumulator2<double, Accumulators.WeightedVariance>>();
                        break;
                    default:
                        aggregator = null;
                        return false;
                }
                return true;
            }

            #endregion
        }

        #endregion

        #region Weighted Mean

        private class WeightedMeanImpl : Aggregator2Group<double>
        {
            private static Func<double, double> _fd;

            public WeightedMeanImpl() : base("Weighted variance")
            {
            }

            #region Specialized aggregators

            protected override bool TrySpecialize(Type type, out IAggregator2<double> aggregator)
            {
                switch (Type.GetTypeCode(type))
                {
                    case TypeCode.Double:
                        aggregator = new DelegateAggregator2<double, double, Accumulators.WeightedMean>();
                        break;
                    case TypeCode.Int32:
                        aggregator = new DelegateAggregator2<int, double, Int32ToDoubleAccumulator2<double, Accumulators.WeightedMean>>();
                        break;
                    case TypeCode.Single:
                        aggregator = new DelegateAggregator2<float, double, SingleToDoubleAccumulator2<double, Accumulators.WeightedMean>>();
                        break;
                    case TypeCode.Decimal:
                        if (_fd == null)
                        {
                            Func<double, double> f = z => z;
                            _fd = f;
                        }
                        // Decimal input uses its own accumulator, whose mean is passed on
                        // unchanged.
                        aggregator = new DelegateAggregator2<decimal, double, Accumulators.DecimalWeightedMean>(_fd);
                        break;
                    default:
                        // Other types get an accumulator and aggregator closed over them by
                        // reflection, plus a compiled square-root delegate built from an
                        // expression tree.
                        Type typeAccum = typeof (Accumulators.WeightedMean<>).MakeGenericType(type);
                        Type aggregatorType = typeof (DelegateAggregator2<,,>)
                            .MakeGenericType(type, typeof (double), typeAccum);

                        ParameterExpression x
                            = Expression.Parameter(type, "z");
                        MethodInfo met = typeof (Math).GetMethod("Sqrt");

                        MethodCallExpression sqrtCall =
                            Expression.Call(met, Expression.Convert(x, typeof (double)));
                        LambdaExpression lambda =
                            Expression.Lambda(sqrtCall, new ParameterExpression[] {x});
                        aggregator = (IAggregator2<double>) Activator.CreateInstance(aggregatorType,
                                                                                     new object[] {lambda.Compile()});
                        break;
                }
                return true;
            }

            #endregion
        }

        #endregion

        #region Weighted Standard Deviation

        private class WeightedStandardDeviationImpl : Aggregator2Group<double>
        {
            private static Func<double, double> _fd1;
            private static Func<double, double> _fd2;
            private static Func<double, double> _fd3;
            private static Func<double, double> _fd4;

            public WeightedStandardDeviationImpl() : base("Variance")
            {
            }

            protected override bool TrySpecialize(Type type, out IAggregator2<double> aggregator)
            {
                switch (Type.GetTypeCode(type))
                {
                    case TypeCode.Double:
                        if (_fd1 == null)
                        {
                            Func<double, double> f = z => Math.Sqrt(z);
                            _fd1 = f;
                        }
                        // Weighted standard deviation uses the same accumulator as
                        // WeightedVariance and applies Math.Sqrt to its result.
                        aggregator = new DelegateAggregator2<double, double, Accumulators.WeightedVariance>(_fd1);
                        break;
                    case TypeCode.Int32:
                        if (_fd2 == null)
                        {
                            Func<double, double> f = z => Math.Sqrt(z);
                            _fd2 = f;
                        }
                        aggregator = new DelegateAggregator2<int, double, Int32ToDoubleAccumulator2<double, Accumulators.WeightedVariance>>(_fd2);
                        break;
                    case TypeCode.Single:
                        if (_fd3 == null)
                        {
                            Func<double, double> f = z => Math.Sqrt(z);
                            _fd3 = f;
                        }
                        aggregator = new DelegateAggregator2<float, double, SingleToDoubleAccumulator2<double, Accumulators.WeightedVariance>>(_fd3);
                        break;
                    case TypeCode.Decimal:
                        if (_fd4 == null)
                        {
                            Func<double, double> f = z => Math.Sqrt((double) z);
                            _fd4 = f;
                        }
                        aggregator = new DelegateAggregator2<decimal, double,
                            Accumulators.DecimalWeightedVariance>(_fd4);
                        break;
                    default:
                        // For other types the types are built by reflection and a compiled
                        // Math.Sqrt delegate is passed in. A type that violates the generic
                        // constraints makes MakeGenericType throw.
                        Type typeAccum = typeof (Accumulators.WeightedVariance<>).MakeGenericType(type);
                        Type aggregatorType = typeof (DelegateAggregator2<,,>)
                            .MakeGenericType(type, typeof (double), typeAccum);

                        ParameterExpression x
                            = Expression.Parameter(type, "z");
                        MethodInfo met = typeof (Math).GetMethod("Sqrt");

                        MethodCallExpression sqrtCall =
                            Expression.Call(met, Expression.Convert(x, typeof (double)));
                        LambdaExpression lambda =
                            Expression.Lambda(sqrtCall, new ParameterExpression[] {x});
                        aggregator = (IAggregator2<double>) Activator.CreateInstance(aggregatorType,
                                                                                     new object[] {lambda.Compile()});
                        break;
                }
                return true;
            }
        }

        #endregion
    }
}
