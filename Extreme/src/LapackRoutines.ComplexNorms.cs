using System;
using Extreme.Collections;
using Extreme.Mathematics;

namespace Extreme
{
    internal partial class LapackRoutines
    {
        /// <summary>
        /// Replaces value by candidate when candidate is larger or NaN, as the norm routines do.
        /// </summary>
        private static double MaxOrNaN(double value, double candidate)
        {
            return value < candidate || double.IsNaN(candidate) ? candidate : value;
        }

        /// <summary>
        /// ZLASSQ: updates scale and sumsq with the real and imaginary parts of x(0..n-1) so that
        /// scale^2 * sumsq becomes the sum of their squares plus scale^2 * sumsq.
        /// </summary>
        private static void ZLASSQ(int n, ArraySlice<DoubleComplex> x, ref double scale, ref double sumsq)
        {
            for (int i = 0; i < n; i++)
            {
                double re = Math.Abs(x[i].Re);
                double im = Math.Abs(x[i].Im);
                foreach (double part in new[] { re, im })
                {
                    if (part > 0.0 || double.IsNaN(part))
                    {
                        if (scale < part)
                        {
                            sumsq = 1.0 + sumsq * (scale / part) * (scale / part);
                            scale = part;
                        }
                        else
                        {
                            sumsq += (part / scale) * (part / scale);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// ZLANGE: the max-abs, one, infinity or Frobenius norm of the m by n complex matrix a.
        /// work (m entries) is used for the infinity norm only.
        /// </summary>
        public static double ZLANGE(MatrixNorm norm, int m, int n, Array2D<DoubleComplex> a, Array1D<double> work)
        {
            double value = 0.0;
            if (Math.Min(m, n) == 0) return value;
            if (norm == MatrixNorm.Maximum)
            {
                for (int j = 0; j < n; j++)
                    for (int i = 0; i < m; i++)
                        value = MaxOrNaN(value, DoubleComplex.Abs(a[i, j]));
            }
            else if (norm == MatrixNorm.OneNorm)
            {
                for (int j = 0; j < n; j++)
                {
                    double sum = 0.0;
                    for (int i = 0; i < m; i++)
                        sum += DoubleComplex.Abs(a[i, j]);
                    value = MaxOrNaN(value, sum);
                }
            }
            else if (norm == MatrixNorm.InfinityNorm)
            {
                for (int i = 0; i < m; i++)
                    work[i] = 0.0;
                for (int j = 0; j < n; j++)
                    for (int i = 0; i < m; i++)
                        work[i] += DoubleComplex.Abs(a[i, j]);
                for (int i = 0; i < m; i++)
                    value = MaxOrNaN(value, work[i]);
            }
            else
            {
                double scale = 0.0, sum = 1.0;
                for (int j = 0; j < n; j++)
                    ZLASSQ(m, a.Column(j), ref scale, ref sum);
                value = scale * Math.Sqrt(sum);
            }
            return value;
        }

        /// <summary>
        /// ZLANTR: the max-abs, one, infinity or Frobenius norm of the m by n complex trapezoidal
        /// matrix whose uplo part is stored in a; with a unit diagonal the stored diagonal is not
        /// read. work (m entries) is used for the infinity norm only.
        /// </summary>
        public static double ZLANTR(MatrixNorm norm, MatrixTriangle uplo, MatrixDiagonal diag, int m, int n, Array2D<DoubleComplex> a, Array1D<double> work)
        {
            double value = 0.0;
            if (Math.Min(m, n) == 0) return value;
            bool upper = uplo == MatrixTriangle.Upper;
            bool unit = diag == MatrixDiagonal.UnitDiagonal;
            if (norm == MatrixNorm.Maximum || norm == MatrixNorm.OneNorm)
            {
                if (norm == MatrixNorm.Maximum && unit) value = 1.0;
                for (int j = 0; j < n; j++)
                {
                    double sum = unit ? 1.0 : 0.0;
                    int first = upper ? 0 : (unit ? j + 1 : j);
                    int last = upper ? Math.Min(m - 1, unit ? j - 1 : j) : m - 1;
                    for (int i = first; i <= last; i++)
                    {
                        if (norm == MatrixNorm.Maximum)
                            value = MaxOrNaN(value, DoubleComplex.Abs(a[i, j]));
                        else
                            sum += DoubleComplex.Abs(a[i, j]);
                    }
                    if (norm == MatrixNorm.OneNorm)
                        value = MaxOrNaN(value, sum);
                }
            }
            else if (norm == MatrixNorm.InfinityNorm)
            {
                for (int i = 0; i < m; i++)
                    work[i] = unit && i < n ? 1.0 : 0.0;
                for (int j = 0; j < n; j++)
                {
                    int first = upper ? 0 : (unit ? j + 1 : j);
                    int last = upper ? Math.Min(m - 1, unit ? j - 1 : j) : m - 1;
                    for (int i = first; i <= last; i++)
                        work[i] += DoubleComplex.Abs(a[i, j]);
                }
                for (int i = 0; i < m; i++)
                    value = MaxOrNaN(value, work[i]);
            }
            else
            {
                double scale = unit ? 1.0 : 0.0;
                double sum = unit ? Math.Min(m, n) : 1.0;
                for (int j = 0; j < n; j++)
                {
                    if (upper)
                        ZLASSQ(Math.Min(m, unit ? j : j + 1), a.Column(j), ref scale, ref sum);
                    else if (unit)
                        ZLASSQ(m - j - 1, a.ColumnFrom(Math.Min(m - 1, j + 1), j), ref scale, ref sum);
                    else
                        ZLASSQ(m - j, a.ColumnFrom(j, j), ref scale, ref sum);
                }
                value = scale * Math.Sqrt(sum);
            }
            return value;
        }

        /// <summary>
        /// ZLANSY: the max-abs, one (= infinity) or Frobenius norm of the complex symmetric matrix
        /// whose uplo triangle is stored in a. work (n entries) is used for the one and infinity
        /// norms.
        /// </summary>
        public static double ZLANSY(MatrixNorm norm, MatrixTriangle uplo, int n, Array2D<DoubleComplex> a, Array1D<double> work)
        {
            return SymmetricOrHermitianNorm(norm, uplo, n, a, work, false);
        }

        /// <summary>
        /// ZLANHE: as ZLANSY for a Hermitian matrix, whose diagonal is taken as real.
        /// </summary>
        public static double ZLANHE(MatrixNorm norm, MatrixTriangle uplo, int n, Array2D<DoubleComplex> a, Array1D<double> work)
        {
            return SymmetricOrHermitianNorm(norm, uplo, n, a, work, true);
        }

        private static double SymmetricOrHermitianNorm(MatrixNorm norm, MatrixTriangle uplo, int n, Array2D<DoubleComplex> a, Array1D<double> work, bool hermitian)
        {
            double value = 0.0;
            if (n == 0) return value;
            bool upper = uplo == MatrixTriangle.Upper;
            Func<int, double> diagonal = j => hermitian ? Math.Abs(a[j, j].Re) : DoubleComplex.Abs(a[j, j]);
            if (norm == MatrixNorm.Maximum)
            {
                for (int j = 0; j < n; j++)
                {
                    int first = upper ? 0 : j + 1;
                    int last = upper ? j - 1 : n - 1;
                    for (int i = first; i <= last; i++)
                        value = MaxOrNaN(value, DoubleComplex.Abs(a[i, j]));
                    value = MaxOrNaN(value, diagonal(j));
                }
            }
            else if (norm == MatrixNorm.OneNorm || norm == MatrixNorm.InfinityNorm)
            {
                for (int i = 0; i < n; i++)
                    work[i] = 0.0;
                for (int j = 0; j < n; j++)
                {
                    int first = upper ? 0 : j + 1;
                    int last = upper ? j - 1 : n - 1;
                    double sum = work[j] + diagonal(j);
                    for (int i = first; i <= last; i++)
                    {
                        double absa = DoubleComplex.Abs(a[i, j]);
                        sum += absa;
                        work[i] += absa;
                    }
                    work[j] = sum;
                }
                for (int i = 0; i < n; i++)
                    value = MaxOrNaN(value, work[i]);
            }
            else
            {
                double scale = 0.0, sum = 1.0;
                for (int j = 0; j < n; j++)
                {
                    if (upper && j > 0)
                        ZLASSQ(j, a.Column(j), ref scale, ref sum);
                    else if (!upper && j < n - 1)
                        ZLASSQ(n - j - 1, a.ColumnFrom(j + 1, j), ref scale, ref sum);
                }
                sum *= 2.0;
                for (int j = 0; j < n; j++)
                {
                    if (hermitian)
                    {
                        double d = Math.Abs(a[j, j].Re);
                        if (d != 0.0)
                        {
                            if (scale < d)
                            {
                                sum = 1.0 + sum * (scale / d) * (scale / d);
                                scale = d;
                            }
                            else
                            {
                                sum += (d / scale) * (d / scale);
                            }
                        }
                    }
                    else
                    {
                        ZLASSQ(1, a.ColumnFrom(j, j), ref scale, ref sum);
                    }
                }
                value = scale * Math.Sqrt(sum);
            }
            return value;
        }
    }
}
