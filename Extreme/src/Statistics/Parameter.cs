using System;
using Extreme.Mathematics;
using Extreme.Statistics.Distributions;
using Extreme.Statistics.Tests;

namespace Extreme.Statistics
{
    /// <summary>
    /// Represents a parameter shared by several variables.
    /// </summary>
    public class Parameter
    {
        private Variable variable;
        private string name;
        private double value;
        private double error;
        private ContinuousDistribution distribution;
        private Func<double, Interval> confidenceCallback;

        /// <summary>
        /// Creates a new instance of the parameter class.
        /// </summary>
        /// <param name="parameterName">The name of this parameter.</param>
        /// <param name="parameterVariable">A variable that belongs
        /// to the population from which this parameter is being sampled.</param>
        /// <param name="parameterValue">The value of this parameter.</param>
        /// <param name="standardError">The standard error of this parameter.</param>
        /// <param name="sampleDistribution">The distribution of the parameter value.</param>
        internal Parameter(string parameterName,
            Variable parameterVariable,
            double parameterValue,
            double standardError,
            ContinuousDistribution sampleDistribution)
        {
            this.name = parameterName;
            this.variable = parameterVariable;
            this.value = parameterValue;
            this.error = standardError;
            this.distribution = sampleDistribution;
        }

        static Func<double, double> expFunc = Math.Exp;
        static Func<double, double> logFunc = Math.Log;
        static Func<double, double> invFunc = (x => 1 / x);

        /// <summary>
        /// Creates a new transfomed parameter by applying the exponential to this one.
        /// </summary>
        /// <param name="parameter">The parameter to transform.</param>
        /// <returns>A parameter whose distribution is that of the result of applying the exponential
        /// function to this parameter's distribution.</returns>
        public static TransformedParameter Exp(Parameter parameter)
        {
            // The second function is the derivative of the first one, used to scale the error. For
            // exp, the derivative is exp itself.
            return new TransformedParameter(
                parameter.name, parameter.variable,
                parameter.value, parameter.error,
                parameter.distribution, expFunc, expFunc);
        }

        /// <summary>
        /// Creates a new transfomed parameter by applying the logarithm to this one.
        /// </summary>
        /// <param name="parameter">The parameter to transform.</param>
        /// <returns>A parameter whose distribution is that of the result of applying the logarithm
        /// function to this parameter's distribution.</returns>
        public static TransformedParameter Log(Parameter parameter)
        {
            // The derivative of log is 1/x, so the transformed error is error / |value|. A value
            // of 0 or less gives an infinite or NaN error.
            return new TransformedParameter(
                parameter.name, parameter.variable,
                parameter.value, parameter.error,
                parameter.distribution, logFunc, invFunc);
        }

        /// <summary>
        /// Gets or sets the callback function to compute non gaussian-style confidence intervals.
        /// </summary>
        internal Func<double, Interval> ConfidenceCallback
        {
            get { return confidenceCallback; }
            set { confidenceCallback = value; }
        }

        /// <summary>
        /// Computes the confidence interval of the value at a given confidence level.
        /// </summary>
        /// <param name="confidenceLevel">The confidence level to calculate.</param>
        /// <returns>An <see cref="Interval"/> containing the central
        /// <paramref name="confidenceLevel"/> values of this parameter.</returns>
        /// <exception cref="ArgumentOutOfRangeException">
        /// <paramref name="confidenceLevel"/> is negative or greater than 1.
        /// </exception>
        public virtual Interval GetConfidenceInterval(double confidenceLevel)
        {
            // Bounds of 0 and 1 are accepted. The callback, when it is set, replaces the
            // computation based on the distribution.
            if (confidenceLevel < 0 || confidenceLevel > 1)
                throw new ArgumentOutOfRangeException("confidenceLevel");

            if (!object.ReferenceEquals(confidenceCallback, null))
                return confidenceCallback(confidenceLevel);

            // These are the quantiles at (1 ± level) / 2. For a symmetrical distribution the lower
            // one is the negated upper one, which saves an inverse evaluation. For example, a
            // normal distribution at 0.95 gives x100 ≈ 1.96 and an interval of value ± 1.96 ·
            // error.
            double x100 = distribution.InverseDistributionFunction(0.5 * (1 + confidenceLevel));
            double x0 = distribution.IsSymmetrical
                      ? -x100
                      : distribution.InverseDistributionFunction(0.5 * (1 - confidenceLevel));
            return new Interval(value + error * x0, value + error * x100);
        }

        /// <summary>
        /// Gets the name of this parameter.
        /// </summary>
        /// <value>The name of this parameter.</value>
        public string Name
        {
            get { return name; }
        }

        /// <summary>
        /// Gets the value of this parameter.
        /// </summary>
        /// <value>The value of this parameter.</value>
        public double Value
        {
            get { return value; }
        }

        /// <summary>
        /// Gets the standard error of this parameter.
        /// </summary>
        /// <value>The standard error of this parameter.</value>
        public double StandardError
        {
            get { return error; }
        }

        /// <summary>
        /// Gets the distribution of this parameter's values.
        /// </summary>
        /// <value>The distribution of the values of this parameter.</value>
        public ContinuousDistribution Distribution
        {
            get { return distribution; }
        }

        /// <summary>
        /// Gets the null-hypothesis value of the test statistic for this parameter.
        /// </summary>
        /// <value>The test statistic for this parameter.</value>
        public virtual double Statistic
        {
            // A zero standard error gives an infinite or NaN statistic.
            get { return value / error; }
        }

        /// <summary>
        /// Gets the parameter's P value.
        /// </summary>
        /// <value>The P value of the hypothesis that this parameter is different from zero.</value>
        public virtual double PValue
        {
            // This is a two-sided p-value, twice the lower tail at -|t|. It only matches a
            // two-sided p-value when the distribution is symmetric about zero.
            get { return 2 * distribution.DistributionFunction(-Math.Abs(Statistic)); }
        }

        /// <summary>
        /// Creates a significance test for this parameter.
        /// </summary>
        public SimpleHypothesisTest GetSignificanceTest()
        {
            return new SimpleHypothesisTest(Statistic, Distribution);
        }

        /// <overloads>
        /// Creates a string representation of this parameter and its value.
        /// </overloads>
        /// <summary>
        /// Creates a string representation of this parameter and its value.
        /// </summary>
        /// <returns>A string representation of this parameter and its value.</returns>
        /// <remarks>
        /// Basic statistics for this parameter are displayed, including value,
        /// standard error, T value and P value.
        /// </remarks>
        public override string ToString()
        {
            return string.Format(System.Globalization.CultureInfo.CurrentCulture,
                "{0,-20}{1,10:F5}{2,10:F5}{3,8:F2} {4,7:F4}",
                name, Value, StandardError, Statistic, PValue);
        }

        /// <summary>
        /// Gets the variable this parameter belongs to.
        /// </summary>
        public Variable Variable
        {
            get { return variable; }
        }

        /// <summary>
        /// Performs a one-sample t-test on this parameter for the null-hypothesis
        /// that its value is zero.
        /// </summary>
        /// <returns>A <see cref="OneSampleTTest"/> object.</returns>
        public OneSampleTTest GetTTest()
        {
            var numericalVariable = this.Variable as NumericalVariable;

            if (numericalVariable == null)
            {
                var studentDist = this.Distribution as StudentTDistribution;
                if (studentDist == null)
                    throw new InvalidOperationException(
                        "The t-test is only available for parameters with a student-t sampling distribution.");

                // Without sample data, a standard deviation is rebuilt as SE · sqrt(df), and the
                // degrees of freedom are truncated to int and passed as the count. The null
                // hypothesis is zero.
                return new OneSampleTTest(
                    this.Value,
                    this.StandardError * Math.Sqrt(studentDist.DegreesOfFreedom),
                    (int)studentDist.DegreesOfFreedom,
                    0);
            }
            else
                return new OneSampleTTest((variable as NumericalVariable), 0);
        }
    }

    /// <summary>
    /// Represents a parameter whose distribution is the result of applying the
    /// specified functions to a parameter distribution.
    /// </summary>
    public class TransformedParameter : Parameter
    {
        /// <summary>
        /// t1 maps the untransformed values and t2 is its derivative. The original value and error
        /// are kept for the test statistic.
        /// </summary>
        Func<double, double> t1, t2;
        double originalValue, originalError;

        /// <summary>
        /// Creates a new instance of the transformed parameter class.
        /// </summary>
        /// <param name="name">The name of this parameter.</param>
        /// <param name="variable">A variable that belongs
        /// to the population from which this parameter is being sampled.</param>
        /// <param name="value">The value of this parameter.</param>
        /// <param name="error">The standard error of this parameter.</param>
        /// <param name="distribution">The distribution of the parameter value.</param>
        /// <param name="t1">The function to map an untransformed parameter value to the
        /// transformed parameter value.</param>
        /// <param name="t2">The derivative of the first function, for the untransformed
        /// parameter value.</param>
        internal TransformedParameter(string name, Variable variable,
            double value, double error, ContinuousDistribution distribution,
            Func<double, double> t1, Func<double, double> t2)
            : base(name, variable, t1(value), Math.Abs(t2(value)) * error, distribution)
        {
            this.originalValue = value;
            this.originalError = error;
            this.t1 = t1;
            this.t2 = t2;
        }

        /// <summary>
        /// Computes the confidence interval of the value at a given confidence level.
        /// </summary>
        /// <param name="confidenceLevel">The confidence level to calculate.</param>
        /// <returns>An <see cref="Interval"/> containing the central
        /// <paramref name="confidenceLevel"/> values of this parameter.</returns>
        /// <exception cref="ArgumentOutOfRangeException">
        /// <paramref name="confidenceLevel"/> is negative or greater than 1.
        /// </exception>
        public override Interval GetConfidenceInterval(double confidenceLevel)
        {
            if (confidenceLevel < 0 || confidenceLevel > 1)
                throw new ArgumentOutOfRangeException("confidenceLevel");

            // The interval is built on the untransformed scale and then its bounds are mapped
            // through t1. Because exp and log are increasing, the lower and upper bounds keep
            // their order.
            if (!object.ReferenceEquals(ConfidenceCallback, null))
            {
                var ci = ConfidenceCallback(confidenceLevel);
                return new Interval(t1(ci.LowerBound), t1(ci.UpperBound));
            }
            double x100 = Distribution.InverseDistributionFunction(0.5 * (1 + confidenceLevel));
            double x0 = Distribution.IsSymmetrical
                      ? -x100
                      : Distribution.InverseDistributionFunction(0.5 * (1 - confidenceLevel));
            return new Interval(t1(originalValue + originalError * x0), t1(originalValue + originalError * x100));
        }

        /// <summary>
        /// Gets the null-hypothesis value of the test statistic for this parameter.
        /// </summary>
        /// <value>The test statistic for this parameter.</value>
        public override double Statistic
        {
            // The test statistic uses the untransformed value and error, so the test stays the
            // same as for the original parameter. The value reported through Value is transformed.
            get { return originalValue / originalError; }
        }
    }
}
