using System;
using System.Collections.Generic;
using Extreme.Mathematics.Algorithms;

namespace Extreme.Mathematics.Calculus
{
    /// <summary>
    /// The cubature rules of <see cref="AdaptiveIntegratorND"/>.
    /// </summary>
    public enum AdaptiveIntegratorNDRule
    {
        /// <summary>
        /// The product of 5-point Gauss-Legendre rules (exact for polynomials of degree 9 in each
        /// variable), with the product of 3-point rules for the error estimate.
        /// </summary>
        Order9
    }

    /// <summary>
    /// Integrates a function of several variables over a box: the region with the largest
    /// estimated error is halved, along the side where the integrand varies most, until the total
    /// error is within the tolerance.
    /// </summary>
    public class AdaptiveIntegratorND
    {
        private static readonly double[] nodes5 = { -0.906179845938663992797626878299, -0.538469310105683091036314420700, 0.0, 0.538469310105683091036314420700, 0.906179845938663992797626878299 };
        private static readonly double[] weights5 = { 0.236926885056189087514264040720, 0.478628670499366468041291514836, 0.568888888888888888888888888889, 0.478628670499366468041291514836, 0.236926885056189087514264040720 };
        private static readonly double[] nodes3 = { -0.774596669241483377035853079956, 0.0, 0.774596669241483377035853079956 };
        private static readonly double[] weights3 = { 0.555555555555555555555555555556, 0.888888888888888888888888888889, 0.555555555555555555555555555556 };

        private double relativeTolerance = 1e-8;
        private double absoluteTolerance = 1e-12;
        private int maxEvaluations = 100000;
        private double estimatedError;

        /// <summary>Gets or sets the function to integrate.</summary>
        public Func<Vector, double> Integrand { get; set; }

        /// <summary>Gets or sets the lower bounds of the box.</summary>
        public Vector LowerBounds { get; set; }

        /// <summary>Gets or sets the upper bounds of the box.</summary>
        public Vector UpperBounds { get; set; }

        /// <summary>Gets or sets the cubature rule.</summary>
        public AdaptiveIntegratorNDRule IntegrationRule { get; set; }

        /// <summary>Gets or sets the relative tolerance.</summary>
        public double RelativeTolerance
        {
            get { return relativeTolerance; }
            set
            {
                if (!(value > 0)) throw new ArgumentOutOfRangeException("value");
                relativeTolerance = value;
            }
        }

        /// <summary>Gets or sets which tolerance ends the subdivision.</summary>
        public ConvergenceCriterion ConvergenceCriterion { get; set; }

        /// <summary>Gets the estimated error of the last integral.</summary>
        public double EstimatedError
        {
            get { return estimatedError; }
        }

        private sealed class Region
        {
            public double[] Lower, Upper;
            public double Value, Error;
            // The side to halve: the one along which the integrand's fourth difference is largest.
            public int Side;
        }

        private static void Apply(Func<Vector, double> f, Region region, ref int evaluations)
        {
            int n = region.Lower.Length;
            double[] point = new double[n];
            var vector = Vector.Create(point, true);
            double volume = 1.0;
            for (int d = 0; d < n; d++)
                volume *= 0.5 * (region.Upper[d] - region.Lower[d]);
            double fine = Product(f, region, nodes5, weights5, point, vector, ref evaluations);
            double coarse = Product(f, region, nodes3, weights3, point, vector, ref evaluations);
            region.Value = volume * fine;
            region.Error = Math.Abs(volume * (fine - coarse));

            // Fourth differences along each axis through the center (Genz and Malik's choice of
            // the side to halve): D(λ) = f(c + λh) + f(c - λh) - 2 f(c) at λ₂ = √(9/70) and
            // λ₃ = √(9/10), and |D(λ₂) - (λ₂/λ₃)² D(λ₃)|.
            const double lambda2 = 0.358568582800318, lambda3 = 0.948683298050514, ratio = 1.0 / 7.0;
            for (int d = 0; d < n; d++)
                vector[d] = 0.5 * (region.Upper[d] + region.Lower[d]);
            double center = f(vector);
            evaluations++;
            double largest = -1.0;
            for (int d = 0; d < n; d++)
            {
                double c = vector[d], h = 0.5 * (region.Upper[d] - region.Lower[d]);
                vector[d] = c + lambda2 * h; double a1 = f(vector);
                vector[d] = c - lambda2 * h; double a2 = f(vector);
                vector[d] = c + lambda3 * h; double b1 = f(vector);
                vector[d] = c - lambda3 * h; double b2 = f(vector);
                vector[d] = c;
                evaluations += 4;
                double difference = Math.Abs(a1 + a2 - 2 * center - ratio * (b1 + b2 - 2 * center));
                if (difference > largest)
                {
                    largest = difference;
                    region.Side = d;
                }
            }
        }

        private static double Product(Func<Vector, double> f, Region region, double[] nodes, double[] weights, double[] point, Vector vector, ref int evaluations)
        {
            int n = point.Length, m = nodes.Length;
            int[] index = new int[n];
            double sum = 0.0;
            while (true)
            {
                double weight = 1.0;
                for (int d = 0; d < n; d++)
                {
                    double center = 0.5 * (region.Upper[d] + region.Lower[d]);
                    double half = 0.5 * (region.Upper[d] - region.Lower[d]);
                    vector[d] = center + half * nodes[index[d]];
                    weight *= weights[index[d]];
                }
                sum += weight * f(vector);
                evaluations++;
                int k = 0;
                while (k < n && ++index[k] == m)
                    index[k++] = 0;
                if (k == n)
                    break;
            }
            return sum;
        }

        /// <summary>Returns the integral of <see cref="Integrand"/> over the box.</summary>
        public double Integrate()
        {
            if (Integrand == null)
                throw new InvalidOperationException("The integrand is not set.");
            if (ReferenceEquals(LowerBounds, null) || ReferenceEquals(UpperBounds, null))
                throw new InvalidOperationException("The bounds are not set.");
            if (LowerBounds.Length != UpperBounds.Length)
                throw new DimensionMismatchException();
            int n = LowerBounds.Length;
            var first = new Region { Lower = LowerBounds.ToArray(), Upper = UpperBounds.ToArray() };
            if (n == 0)
            {
                estimatedError = 0.0;
                return Integrand(Vector.Create(0));
            }
            int evaluations = 0;
            Apply(Integrand, first, ref evaluations);
            var regions = new List<Region> { first };
            double total = first.Value, error = first.Error;
            while (!Converged(total, error) && evaluations < maxEvaluations)
            {
                int worst = 0;
                for (int i = 1; i < regions.Count; i++)
                    if (regions[i].Error > regions[worst].Error)
                        worst = i;
                var region = regions[worst];
                int side = region.Side;
                double middle = 0.5 * (region.Lower[side] + region.Upper[side]);
                var left = new Region { Lower = (double[])region.Lower.Clone(), Upper = (double[])region.Upper.Clone() };
                var right = new Region { Lower = (double[])region.Lower.Clone(), Upper = (double[])region.Upper.Clone() };
                left.Upper[side] = middle;
                right.Lower[side] = middle;
                Apply(Integrand, left, ref evaluations);
                Apply(Integrand, right, ref evaluations);
                regions[worst] = left;
                regions.Add(right);
                total = 0.0;
                error = 0.0;
                foreach (var r in regions)
                {
                    total += r.Value;
                    error += r.Error;
                }
            }
            estimatedError = error;
            return total;
        }

        private bool Converged(double total, double error)
        {
            switch (ConvergenceCriterion)
            {
                case ConvergenceCriterion.WithinAbsoluteTolerance:
                    return error <= absoluteTolerance;
                case ConvergenceCriterion.WithinAnyTolerance:
                    return error <= absoluteTolerance || error <= relativeTolerance * Math.Abs(total);
                default:
                    return error <= relativeTolerance * Math.Abs(total);
            }
        }
    }
}
