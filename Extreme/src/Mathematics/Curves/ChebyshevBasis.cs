using System;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme.Mathematics.Curves
{
    /// <summary>
    /// The Chebyshev polynomials T_0/2, T_1, ..., T_n on an interval [lowerBound, upperBound],
    /// the basis of a <see cref="ChebyshevSeries"/> (whose first coefficient counts half).
    /// </summary>
    [Serializable]
    public sealed class ChebyshevBasis : FunctionBasis
    {
        readonly double lower;
        readonly double upper;

        /// <summary>Initializes the basis of Chebyshev polynomials up to the given degree on an interval.</summary>
        public ChebyshevBasis(double lowerBound, double upperBound, int degree)
            : base(degree + 1)
        {
            this.lower = lowerBound;
            this.upper = upperBound;
        }

        double Scale(double x)
        {
            return (x - lower + x - upper) / (upper - lower);
        }

        /// <summary>Gets the basis function at the given index.</summary>
        public override Func<double, double> this[int index]
        {
            get
            {
                if (index < 0 || index >= Length)
                    throw new ArgumentOutOfRangeException("index");
                return x =>
                {
                    DenseVector values = new DenseVector(index + 1);
                    Fill(Scale(x), values, index + 1);
                    return values[index];
                };
            }
        }

        static void Fill(double z, DenseVector values, int n)
        {
            double previous = 1.0, current = z;
            values[0] = 0.5;
            if (n > 1) values[1] = z;
            for (int k = 2; k < n; k++)
            {
                double next = 2 * z * current - previous;
                values[k] = next;
                previous = current;
                current = next;
            }
        }

        /// <summary>Fills <paramref name="values"/> with the value of each basis function at x.</summary>
        public override void FillValues(double x, DenseVector values)
        {
            if (object.ReferenceEquals(values, null))
                throw new ArgumentNullException("values");
            Fill(Scale(x), values, Length);
        }

        /// <summary>Fills <paramref name="derivatives"/> with the derivative of each basis function at x.</summary>
        public override void FillDerivatives(double x, DenseVector derivatives)
        {
            if (object.ReferenceEquals(derivatives, null))
                throw new ArgumentNullException("derivatives");
            // T_k'(z) = k U_{k-1}(z), and dz/dx = 2/(upper - lower).
            double z = Scale(x), scale = 2.0 / (upper - lower);
            double uPrevious = 0.0, u = 1.0;
            derivatives[0] = 0.0;
            for (int k = 1; k < Length; k++)
            {
                derivatives[k] = scale * k * u;
                double next = 2 * z * u - uPrevious;
                uPrevious = u;
                u = next;
            }
        }

        /// <summary>Returns the Chebyshev series over this basis that fits the data best in the least squares sense.</summary>
        public override LinearCombination LeastSquaresFit(Vector xValues, Vector yValues)
        {
            return new ChebyshevSeries(lower, upper, LeastSquaresCoefficients(xValues, yValues));
        }
    }
}
