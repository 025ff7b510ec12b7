using System;
using Extreme.Mathematics.LinearAlgebra;
using Extreme.Statistics.Distributions;

namespace Extreme.Mathematics.Curves
{
    /// <summary>
    /// Fits a <see cref="LinearCombination"/> to data by weighted linear least squares.
    /// </summary>
    public class LinearCurveFitter : CurveFitter
    {
        LinearCombination curve;
        SymmetricMatrix covariance;
        double sigma;
        int degreesOfFreedom;

        /// <summary>Gets or sets the linear combination that is fitted.</summary>
        public override Curve Curve
        {
            get { return curve; }
            set { curve = (LinearCombination)value; }
        }

        /// <summary>Solves the weighted normal equations; the variance-covariance matrix is s^2 (B'WB)^-1.</summary>
        protected override Curve ComputeFit(ref DenseVector solution, ref SymmetricMatrix varianceCovarianceMatrix, ref double standardError)
        {
            FunctionBasis basis = curve.Basis;
            int n = XValues.Length, p = basis.Length;
            Vector weights = WeightVector;
            double[,] a = new double[p, 2 * p + 1];
            DenseVector values = new DenseVector(p);
            for (int k = 0; k < n; k++)
            {
                basis.FillValues(XValues[k], values);
                double w = weights[k];
                for (int i = 0; i < p; i++)
                {
                    for (int j = 0; j < p; j++)
                        a[i, j] += w * values[i] * values[j];
                    a[i, 2 * p] += w * values[i] * YValues[k];
                }
            }
            for (int i = 0; i < p; i++)
                a[i, p + i] = 1.0;
            // Gauss-Jordan elimination with partial pivoting gives the coefficients and (B'WB)^-1.
            for (int c = 0; c < p; c++)
            {
                int pivot = c;
                for (int r = c + 1; r < p; r++)
                    if (Math.Abs(a[r, c]) > Math.Abs(a[pivot, c])) pivot = r;
                for (int j = 0; j <= 2 * p; j++)
                {
                    double t = a[c, j]; a[c, j] = a[pivot, j]; a[pivot, j] = t;
                }
                double d = a[c, c];
                for (int j = 0; j <= 2 * p; j++)
                    a[c, j] /= d;
                for (int r = 0; r < p; r++)
                {
                    if (r == c) continue;
                    double f = a[r, c];
                    for (int j = 0; j <= 2 * p; j++)
                        a[r, j] -= f * a[c, j];
                }
            }
            for (int i = 0; i < p; i++)
                curve.Parameters[i] = a[i, 2 * p];

            double sum = 0.0;
            for (int k = 0; k < n; k++)
            {
                double r = YValues[k] - curve.ValueAt(XValues[k]);
                Residuals[k] = r;
                sum += weights[k] * r * r;
            }
            degreesOfFreedom = n - p;
            sigma = degreesOfFreedom > 0 ? Math.Sqrt(sum / degreesOfFreedom) : 0.0;
            covariance = new SymmetricMatrix(p);
            for (int i = 0; i < p; i++)
                for (int j = 0; j <= i; j++)
                    covariance[i, j] = sigma * sigma * a[i, p + j];
            solution = new DenseVector(curve.Parameters.ToArray());
            varianceCovarianceMatrix = covariance;
            standardError = sigma;
            return curve;
        }

        // Variance of the fitted value at x: b(x)' V b(x).
        double FittedVariance(double x)
        {
            Vector b = curve.Basis.ValuesAt(x);
            double v = 0.0;
            for (int i = 0; i < b.Length; i++)
                for (int j = 0; j < b.Length; j++)
                    v += b[i] * covariance[i, j] * b[j];
            return v;
        }

        double T(double confidenceLevel)
        {
            return new StudentTDistribution(degreesOfFreedom).InverseDistributionFunction(0.5 + 0.5 * confidenceLevel);
        }

        /// <summary>Returns the half width of the prediction band at x for the given confidence level.</summary>
        public override double GetPredictionBandwidth(double x, double confidenceLevel)
        {
            return T(confidenceLevel) * Math.Sqrt(sigma * sigma + FittedVariance(x));
        }

        /// <summary>Returns the half width of the confidence band of the fitted curve at x for the given confidence level.</summary>
        public override double GetConfidenceBandwidth(double x, double confidenceLevel)
        {
            return T(confidenceLevel) * Math.Sqrt(FittedVariance(x));
        }
    }
}
