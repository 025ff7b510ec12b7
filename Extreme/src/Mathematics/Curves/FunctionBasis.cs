using System;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme.Mathematics.Curves
{
    /// <summary>
    /// A finite set of functions of one variable, the basis of a <see cref="LinearCombination"/>.
    /// </summary>
    [Serializable]
    public abstract class FunctionBasis
    {
        readonly int length;

        /// <summary>Initializes a basis of the given number of functions.</summary>
        protected FunctionBasis(int length)
        {
            this.length = length;
        }

        /// <summary>Gets the number of functions in the basis.</summary>
        public int Length
        {
            get { return length; }
        }

        /// <summary>Gets the basis function at the given index.</summary>
        public abstract Func<double, double> this[int index] { get; }

        /// <summary>Fills <paramref name="values"/> with the value of each basis function at x.</summary>
        public abstract void FillValues(double x, DenseVector values);

        /// <summary>Fills <paramref name="derivatives"/> with the derivative of each basis function at x.</summary>
        public abstract void FillDerivatives(double x, DenseVector derivatives);

        /// <summary>Returns the values of the basis functions at x.</summary>
        public Vector ValuesAt(double x)
        {
            DenseVector values = new DenseVector(length);
            FillValues(x, values);
            return values;
        }

        /// <summary>Returns the derivatives of the basis functions at x.</summary>
        public Vector DerivativesAt(double x)
        {
            DenseVector derivatives = new DenseVector(length);
            FillDerivatives(x, derivatives);
            return derivatives;
        }

        /// <summary>Returns the linear combination over this basis that fits the data best in the least squares sense.</summary>
        public virtual LinearCombination LeastSquaresFit(Vector xValues, Vector yValues)
        {
            return new LinearCombination(this, LeastSquaresCoefficients(xValues, yValues));
        }

        /// <summary>Solves the normal equations (B'B)c = B'y of the basis values B at the x values.</summary>
        internal double[] LeastSquaresCoefficients(Vector xValues, Vector yValues)
        {
            if (object.ReferenceEquals(xValues, null))
                throw new ArgumentNullException("xValues");
            if (object.ReferenceEquals(yValues, null))
                throw new ArgumentNullException("yValues");
            if (xValues.Length != yValues.Length)
                ThrowHelper.ThrowDimensionMismatch("xValues", "yValues");
            int n = length;
            double[,] a = new double[n, n + 1];
            DenseVector values = new DenseVector(n);
            for (int k = 0; k < xValues.Length; k++)
            {
                FillValues(xValues.GetValue(k), values);
                double y = yValues.GetValue(k);
                for (int i = 0; i < n; i++)
                {
                    for (int j = 0; j < n; j++)
                        a[i, j] += values[i] * values[j];
                    a[i, n] += values[i] * y;
                }
            }
            // Gaussian elimination with partial pivoting.
            for (int c = 0; c < n; c++)
            {
                int p = c;
                for (int r = c + 1; r < n; r++)
                    if (Math.Abs(a[r, c]) > Math.Abs(a[p, c])) p = r;
                for (int j = c; j <= n; j++)
                {
                    double t = a[c, j]; a[c, j] = a[p, j]; a[p, j] = t;
                }
                for (int r = c + 1; r < n; r++)
                {
                    double f = a[r, c] / a[c, c];
                    for (int j = c; j <= n; j++)
                        a[r, j] -= f * a[c, j];
                }
            }
            double[] coefficients = new double[n];
            for (int i = n - 1; i >= 0; i--)
            {
                double s = a[i, n];
                for (int j = i + 1; j < n; j++)
                    s -= a[i, j] * coefficients[j];
                coefficients[i] = s / a[i, i];
            }
            return coefficients;
        }
    }
}
