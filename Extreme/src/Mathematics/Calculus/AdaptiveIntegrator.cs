using System;
using System.Collections.Generic;

namespace Extreme.Mathematics.Calculus
{
    /// <summary>
    /// Integrates a function of one variable over a finite or infinite interval with the 10-point
    /// Gauss and 21-point Kronrod rules, halving the subinterval with the largest error until the
    /// estimated error is within the tolerance.
    /// </summary>
    public class AdaptiveIntegrator
    {
        // Kronrod nodes (the odd ones are the Gauss nodes) and weights on [-1, 1], from the
        // outside in; the last is the center.
        private static readonly double[] kronrodNodes = {
            0.995657163025808080735527280689003, 0.973906528517171720077964012084452,
            0.930157491355708226001207180059508, 0.865063366688984510732096688423493,
            0.780817726586416897063717578345042, 0.679409568299024406234327365114874,
            0.562757134668604683339000099272694, 0.433395394129247190799265943165784,
            0.294392862701460198131126603103866, 0.148874338981631210884826001129720,
            0.0 };
        private static readonly double[] kronrodWeights = {
            0.011694638867371874278064396062192, 0.032558162307964727478818972459390,
            0.054755896574351996031381300244580, 0.075039674810919952767043140916190,
            0.093125454583697605535065465083366, 0.109387158802297641899210590325805,
            0.123491976262065851077208980759611, 0.134709217311473325928054001771707,
            0.142775938577060080797094273138717, 0.147739104901338491374841515972068,
            0.149445554002916905664936468389821 };
        private static readonly double[] gaussWeights = {
            0.066671344308688137593568809893332, 0.149451349150580593145776339657697,
            0.219086362515982043995534934228163, 0.269266719309996355091226921569469,
            0.295524224714752870173892994651673 };

        private double relativeTolerance = 1e-10;
        private double absoluteTolerance = 1e-14;
        private int maxSubintervals = 1000;
        private double estimatedError;

        /// <summary>Gets the estimated error of the last integral.</summary>
        public double EstimatedError
        {
            get { return estimatedError; }
        }

        /// <summary>
        /// Integrates a function from <paramref name="lowerBound"/> to <paramref name="upperBound"/>;
        /// either bound may be infinite.
        /// </summary>
        public double Integrate(Func<double, double> integrand, double lowerBound, double upperBound)
        {
            if (integrand == null)
                throw new ArgumentNullException("integrand");
            if (lowerBound == upperBound)
            {
                estimatedError = 0.0;
                return 0.0;
            }
            if (lowerBound > upperBound)
                return -Integrate(integrand, upperBound, lowerBound);
            bool lowerInfinite = double.IsNegativeInfinity(lowerBound);
            bool upperInfinite = double.IsPositiveInfinity(upperBound);
            // Infinite intervals are mapped onto finite ones: x = t / (1 - t^2) on (-1, 1),
            // x = a + t / (1 - t) and x = b - t / (1 - t) on [0, 1).
            if (lowerInfinite && upperInfinite)
                return IntegrateFinite(t =>
                {
                    double s = 1 - t * t;
                    return integrand(t / s) * (1 + t * t) / (s * s);
                }, -1.0, 1.0);
            if (upperInfinite)
                return IntegrateFinite(t =>
                {
                    double s = 1 - t;
                    return integrand(lowerBound + t / s) / (s * s);
                }, 0.0, 1.0);
            if (lowerInfinite)
                return IntegrateFinite(t =>
                {
                    double s = 1 - t;
                    return integrand(upperBound - t / s) / (s * s);
                }, 0.0, 1.0);
            return IntegrateFinite(integrand, lowerBound, upperBound);
        }

        private double IntegrateFinite(Func<double, double> f, double a, double b)
        {
            var pieces = new List<double[]>();   // { lower, upper, integral, error }
            pieces.Add(Rule(f, a, b));
            double total = pieces[0][2], error = pieces[0][3];
            while (error > Math.Max(absoluteTolerance, relativeTolerance * Math.Abs(total))
                && pieces.Count < maxSubintervals)
            {
                int worst = 0;
                for (int i = 1; i < pieces.Count; i++)
                    if (pieces[i][3] > pieces[worst][3]) worst = i;
                double[] piece = pieces[worst];
                double middle = 0.5 * (piece[0] + piece[1]);
                if (middle <= piece[0] || middle >= piece[1])
                    break;  // the interval cannot be split any further
                double[] left = Rule(f, piece[0], middle), right = Rule(f, middle, piece[1]);
                pieces[worst] = left;
                pieces.Add(right);
                total = 0.0; error = 0.0;
                foreach (double[] p in pieces)
                {
                    total += p[2];
                    error += p[3];
                }
            }
            estimatedError = error;
            return total;
        }

        // The Kronrod estimate on [a, b] and its difference from the Gauss estimate.
        private static double[] Rule(Func<double, double> f, double a, double b)
        {
            double center = 0.5 * (a + b), halfLength = 0.5 * (b - a);
            double fc = f(center);
            double kronrod = kronrodWeights[10] * fc, gauss = 0.0;
            for (int i = 0; i < 10; i++)
            {
                double dx = halfLength * kronrodNodes[i];
                double sum = f(center - dx) + f(center + dx);
                kronrod += kronrodWeights[i] * sum;
                if (i % 2 == 1)
                    gauss += gaussWeights[i / 2] * sum;
            }
            return new double[] { a, b, kronrod * halfLength, Math.Abs((kronrod - gauss) * halfLength) };
        }
    }
}
