using System;
using Extreme.Mathematics.LinearAlgebra;
using Extreme.Statistics.Distributions;

namespace Extreme.Mathematics.Curves
{
    /// <summary>
    /// Fits a <see cref="NonlinearCurve"/> to data by weighted nonlinear least squares (Levenberg-Marquardt).
    /// </summary>
    public class NonlinearCurveFitter : CurveFitter
    {
        NonlinearCurve curve;
        double[,] inverse;
        double sigma;
        int degreesOfFreedom;

        /// <summary>Gets or sets the curve that is fitted.</summary>
        public override Curve Curve
        {
            get { return curve; }
            set { curve = (NonlinearCurve)value; }
        }

        double SumOfSquares(Vector weights)
        {
            double sum = 0.0;
            for (int k = 0; k < XValues.Length; k++)
            {
                double r = YValues[k] - curve.ValueAt(XValues[k]);
                sum += weights[k] * r * r;
            }
            return sum;
        }

        // The normal matrix J'WJ (in a[.., 0..p-1]) and J'Wr (in a[.., p]) at the current parameters.
        double[,] NormalEquations(Vector weights, int p)
        {
            double[,] a = new double[p, p + 1];
            DenseVector d = new DenseVector(p);
            for (int k = 0; k < XValues.Length; k++)
            {
                curve.FillPartialDerivatives(XValues[k], d);
                double r = YValues[k] - curve.ValueAt(XValues[k]);
                double w = weights[k];
                for (int i = 0; i < p; i++)
                {
                    for (int j = 0; j < p; j++)
                        a[i, j] += w * d[i] * d[j];
                    a[i, p] += w * d[i] * r;
                }
            }
            return a;
        }

        // Gauss-Jordan elimination with partial pivoting on a p x (p + m) array; the right part becomes the solution.
        static void Eliminate(double[,] a, int p)
        {
            int columns = a.GetLength(1);
            for (int c = 0; c < p; c++)
            {
                int pivot = c;
                for (int r = c + 1; r < p; r++)
                    if (Math.Abs(a[r, c]) > Math.Abs(a[pivot, c])) pivot = r;
                for (int j = 0; j < columns; j++)
                {
                    double t = a[c, j]; a[c, j] = a[pivot, j]; a[pivot, j] = t;
                }
                double d = a[c, c];
                for (int j = 0; j < columns; j++)
                    a[c, j] /= d;
                for (int r = 0; r < p; r++)
                {
                    if (r == c) continue;
                    double f = a[r, c];
                    for (int j = 0; j < columns; j++)
                        a[r, j] -= f * a[c, j];
                }
            }
        }

        /// <summary>Minimizes the weighted sum of squared residuals starting from the initial guess.</summary>
        protected override Curve ComputeFit(ref DenseVector solution, ref SymmetricMatrix varianceCovarianceMatrix, ref double standardError)
        {
            int n = XValues.Length, p = curve.Parameters.Count;
            Vector start = InitialGuess ?? curve.GetInitialFitParameters(XValues, YValues);
            for (int i = 0; i < p; i++)
                curve.Parameters[i] = start[i];
            Vector weights = WeightVector;
            double lambda = 1e-3;
            double sum = SumOfSquares(weights);
            bool converged = false;
            for (int iteration = 0; iteration < 200 && !converged; iteration++)
            {
                double[,] a = NormalEquations(weights, p);
                double[] old = curve.Parameters.ToArray();
                bool improved = false;
                while (lambda < 1e16)
                {
                    double[,] m = (double[,])a.Clone();
                    for (int i = 0; i < p; i++)
                        m[i, i] += lambda * Math.Max(a[i, i], 1e-300);
                    Eliminate(m, p);
                    for (int i = 0; i < p; i++)
                        curve.Parameters[i] = old[i] + m[i, p];
                    double trial = SumOfSquares(weights);
                    if (trial <= sum)
                    {
                        improved = true;
                        double change = sum - trial;
                        sum = trial;
                        lambda = Math.Max(lambda / 10, 1e-12);
                        converged = change <= 1e-14 * (1 + sum);
                        break;
                    }
                    lambda *= 10;
                }
                if (!improved)
                {
                    for (int i = 0; i < p; i++)
                        curve.Parameters[i] = old[i];
                    break;
                }
            }

            for (int k = 0; k < n; k++)
                Residuals[k] = YValues[k] - curve.ValueAt(XValues[k]);
            degreesOfFreedom = n - p;
            sigma = degreesOfFreedom > 0 ? Math.Sqrt(sum / degreesOfFreedom) : 0.0;
            double[,] normal = NormalEquations(weights, p);
            inverse = new double[p, 2 * p];
            for (int i = 0; i < p; i++)
            {
                for (int j = 0; j < p; j++)
                    inverse[i, j] = normal[i, j];
                inverse[i, p + i] = 1.0;
            }
            Eliminate(inverse, p);
            SymmetricMatrix covariance = new SymmetricMatrix(p);
            for (int i = 0; i < p; i++)
                for (int j = 0; j <= i; j++)
                    covariance[i, j] = sigma * sigma * inverse[i, p + j];
            solution = new DenseVector(curve.Parameters.ToArray());
            varianceCovarianceMatrix = covariance;
            standardError = sigma;
            return curve;
        }

        // Variance of the fitted value at x: g' V g with g the partial derivatives to the parameters.
        double FittedVariance(double x)
        {
            int p = curve.Parameters.Count;
            DenseVector g = new DenseVector(p);
            curve.FillPartialDerivatives(x, g);
            double v = 0.0;
            for (int i = 0; i < p; i++)
                for (int j = 0; j < p; j++)
                    v += g[i] * sigma * sigma * inverse[i, p + j] * g[j];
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
