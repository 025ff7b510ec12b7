using System;
using Extreme.Collections;
using Extreme.Mathematics;

namespace Extreme
{
    internal partial class RQ
    {
        /// <summary>
        /// DLASSQ: updates scale and sumsq with x(0..n-1) so that scale^2 * sumsq becomes the sum
        /// of their squares plus scale^2 * sumsq.
        /// </summary>
        public static void V(int n, ArraySlice<double> x, ref double scale, ref double sumsq)
        {
            for (int i = 0; i < n; i++)
            {
                double absxi = Math.Abs(x[i]);
                if (absxi > 0.0 || double.IsNaN(absxi))
                {
                    if (scale < absxi)
                    {
                        sumsq = 1.0 + sumsq * (scale / absxi) * (scale / absxi);
                        scale = absxi;
                    }
                    else
                    {
                        sumsq += (absxi / scale) * (absxi / scale);
                    }
                }
            }
        }

        /// <summary>
        /// DLASET: sets the off-diagonal elements of the uplo part of the m by n matrix a to alpha
        /// and its diagonal to beta (the whole matrix when uplo is neither Upper nor Lower).
        /// </summary>
        public static void O(MatrixTriangle uplo, int m, int n, double alpha, double beta, Array2D<double> a)
        {
            for (int j = 0; j < n; j++)
            {
                int first = uplo == MatrixTriangle.Lower ? j + 1 : 0;
                int last = uplo == MatrixTriangle.Upper ? Math.Min(j, m) - 1 : m - 1;
                for (int i = first; i <= last; i++)
                    if (i != j) a[i, j] = alpha;
            }
            for (int i = 0; i < Math.Min(m, n); i++)
                a[i, i] = beta;
        }

        /// <summary>
        /// DLANGE: the max-abs, one, infinity or Frobenius norm of the m by n matrix a.
        /// work (m entries) is used for the infinity norm only.
        /// </summary>
        public static double O(MatrixNorm norm, int m, int n, Array2D<double> a, Array1D<double> work)
        {
            double value = 0.0;
            if (Math.Min(m, n) == 0) return value;
            if (norm == MatrixNorm.Maximum)
            {
                for (int j = 0; j < n; j++)
                    for (int i = 0; i < m; i++)
                        value = MaxOrNaN(value, Math.Abs(a[i, j]));
            }
            else if (norm == MatrixNorm.OneNorm)
            {
                for (int j = 0; j < n; j++)
                {
                    double sum = 0.0;
                    for (int i = 0; i < m; i++)
                        sum += Math.Abs(a[i, j]);
                    value = MaxOrNaN(value, sum);
                }
            }
            else if (norm == MatrixNorm.InfinityNorm)
            {
                for (int i = 0; i < m; i++)
                    work[i] = 0.0;
                for (int j = 0; j < n; j++)
                    for (int i = 0; i < m; i++)
                        work[i] += Math.Abs(a[i, j]);
                for (int i = 0; i < m; i++)
                    value = MaxOrNaN(value, work[i]);
            }
            else
            {
                double scale = 0.0, sum = 1.0;
                for (int j = 0; j < n; j++)
                    V(m, a.Column(j), ref scale, ref sum);
                value = scale * Math.Sqrt(sum);
            }
            return value;
        }

        /// <summary>
        /// DLANTR: the max-abs, one, infinity or Frobenius norm of the m by n trapezoidal matrix
        /// whose uplo part is stored in a; with a unit diagonal the stored diagonal is not read.
        /// work (m entries) is used for the infinity norm only.
        /// </summary>
        public static double O(MatrixNorm norm, MatrixTriangle uplo, MatrixDiagonal diag, int m, int n, Array2D<double> a, Array1D<double> work)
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
                            value = MaxOrNaN(value, Math.Abs(a[i, j]));
                        else
                            sum += Math.Abs(a[i, j]);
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
                        work[i] += Math.Abs(a[i, j]);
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
                        V(Math.Min(m, unit ? j : j + 1), a.Column(j), ref scale, ref sum);
                    else if (unit)
                        V(m - j - 1, a.ColumnFrom(Math.Min(m - 1, j + 1), j), ref scale, ref sum);
                    else
                        V(m - j, a.ColumnFrom(j, j), ref scale, ref sum);
                }
                value = scale * Math.Sqrt(sum);
            }
            return value;
        }

        /// <summary>
        /// DLANSY: the max-abs, one (= infinity) or Frobenius norm of the symmetric matrix whose
        /// uplo triangle is stored in a. work (n entries) is used for the one and infinity norms.
        /// </summary>
        public static double O(MatrixNorm norm, MatrixTriangle uplo, int n, Array2D<double> a, Array1D<double> work)
        {
            double value = 0.0;
            if (n == 0) return value;
            bool upper = uplo == MatrixTriangle.Upper;
            if (norm == MatrixNorm.Maximum)
            {
                for (int j = 0; j < n; j++)
                {
                    int first = upper ? 0 : j;
                    int last = upper ? j : n - 1;
                    for (int i = first; i <= last; i++)
                        value = MaxOrNaN(value, Math.Abs(a[i, j]));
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
                    double sum = work[j] + Math.Abs(a[j, j]);
                    for (int i = first; i <= last; i++)
                    {
                        double absa = Math.Abs(a[i, j]);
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
                        V(j, a.Column(j), ref scale, ref sum);
                    else if (!upper && j < n - 1)
                        V(n - j - 1, a.ColumnFrom(j + 1, j), ref scale, ref sum);
                }
                sum *= 2.0;
                for (int j = 0; j < n; j++)
                    V(1, a.ColumnFrom(j, j), ref scale, ref sum);
                value = scale * Math.Sqrt(sum);
            }
            return value;
        }
        /// <summary>
        /// DLAMCH: machine parameters of IEEE double with rounding: 'E' relative machine
        /// precision (half the spacing at 1), 'S' safe minimum (the smallest normal number, so
        /// that its reciprocal does not overflow), 'B' base, 'P' eps * base, 'N' mantissa digits,
        /// 'R' rounding, 'M' minimum exponent, 'U' underflow threshold, 'L' maximum exponent,
        /// 'O' overflow threshold.
        /// </summary>
        internal static double DLAMCH(char cmach)
        {
            switch (char.ToUpperInvariant(cmach))
            {
                case 'B': return 2.0;
                case 'E': return 1.1102230246251565E-16;
                case 'P': return 2.220446049250313E-16;
                case 'N': return 53.0;
                case 'R': return 1.0;
                case 'M': return -1021.0;
                case 'U': return 2.225073858507201E-308;
                case 'L': return 1024.0;
                case 'O': return double.MaxValue;
                case 'S': return 2.2250738585072014E-308;
                default: return double.NaN;
            }
        }

        /// <summary>
        /// ILADLR: the number of rows up to and including the last row of the m by n matrix a
        /// with a non-zero entry.
        /// </summary>
        public static int O(int m, int n, Array2D<double> a)
        {
            if (m == 0) return m;
            if (a[m - 1, 0] != 0.0 || a[m - 1, n - 1] != 0.0) return m;
            int result = 0;
            for (int j = 0; j < n; j++)
            {
                int i = m;
                while (i >= 1 && a[i - 1, j] == 0.0) i--;
                result = Math.Max(result, i);
            }
            return result;
        }

        /// <summary>
        /// ILADLC: the number of columns up to and including the last column of the m by n matrix
        /// a with a non-zero entry.
        /// </summary>
        public static int V(int m, int n, Array2D<double> a)
        {
            if (n == 0) return n;
            if (a[0, n - 1] != 0.0 || a[m - 1, n - 1] != 0.0) return n;
            for (int j = n; j >= 1; j--)
                for (int i = 0; i < m; i++)
                    if (a[i, j - 1] != 0.0) return j;
            return 0;
        }
        /// <summary>
        /// DLABAD: would take the square roots of small and large on machines with a very wide
        /// exponent range; for double it leaves both unchanged, as BO's does.
        /// </summary>
        internal static void Ignore(ref double small, ref double large)
        {
        }

        /// <summary>
        /// DRSCL: multiplies the first n entries of x by 1/a without overflow or underflow in
        /// forming the reciprocal.
        /// </summary>
        public static void O(int n, double a, ArraySlice<double> x)
        {
            if (n <= 0) return;
            double smlnum = DLAMCH('S');
            double bignum = 1.0 / smlnum;
            Ignore(ref smlnum, ref bignum);
            double cden = a;
            double cnum = 1.0;
            bool done;
            do
            {
                double cden1 = cden * smlnum;
                double cnum1 = cnum / bignum;
                double mul;
                if (Math.Abs(cden1) > Math.Abs(cnum) && cnum != 0.0)
                {
                    mul = smlnum;
                    done = false;
                    cden = cden1;
                }
                else if (Math.Abs(cnum1) > Math.Abs(cden))
                {
                    mul = bignum;
                    done = false;
                    cnum = cnum1;
                }
                else
                {
                    mul = cnum / cden;
                    done = true;
                }
                Mathematics.CoreImplementations.LinearAlgebra.MultiplyInPlace(n, mul, x);
            } while (!done);
        }

        /// <summary>
        /// DLACN2: estimates the 1-norm of a square matrix by reverse communication. The caller
        /// starts with kase = 0 and, while kase is returned non-zero, overwrites x with A * x
        /// (kase 1) or A' * x (kase 2) and calls again; est then holds the estimate and v the
        /// vector with est = norm(A * v) / norm(v). isgn holds the sign pattern and isave the
        /// state between calls (one-based indices, as ZLACN2).
        /// </summary>
        public static void O(int n, Array1D<double> v, Array1D<double> x, Array1D<int> isgn, ref double est, ref int kase, Array1D<int> isave)
        {
            const int itmax = 5;
            if (kase == 0)
            {
                for (int i = 0; i < n; i++)
                    x[i] = 1.0 / n;
                kase = 1;
                isave[0] = 1;
                return;
            }
            bool unitVector = false;
            switch (isave[0])
            {
                case 1:
                    if (n == 1)
                    {
                        v[0] = x[0];
                        est = Math.Abs(v[0]);
                        kase = 0;
                        return;
                    }
                    est = AbsoluteSum(n, x);
                    for (int i = 0; i < n; i++)
                    {
                        x[i] = x[i] >= 0.0 ? 1.0 : -1.0;
                        isgn[i] = (int)x[i];
                    }
                    kase = 2;
                    isave[0] = 2;
                    return;
                case 2:
                    isave[1] = IndexOfMaxAbs(n, x);
                    isave[2] = 2;
                    unitVector = true;
                    break;
                case 3:
                    {
                        for (int i = 0; i < n; i++)
                            v[i] = x[i];
                        double estold = est;
                        est = AbsoluteSum(n, v);
                        bool repeated = true;
                        for (int i = 0; i < n; i++)
                            if ((x[i] >= 0.0 ? 1 : -1) != isgn[i])
                            {
                                repeated = false;
                                break;
                            }
                        if (repeated || est <= estold)
                            break;
                        for (int i = 0; i < n; i++)
                        {
                            x[i] = x[i] >= 0.0 ? 1.0 : -1.0;
                            isgn[i] = (int)x[i];
                        }
                        kase = 2;
                        isave[0] = 4;
                        return;
                    }
                case 4:
                    {
                        int jlast = isave[1];
                        isave[1] = IndexOfMaxAbs(n, x);
                        if (x[jlast - 1] != Math.Abs(x[isave[1] - 1]) && isave[2] < itmax)
                        {
                            isave[2]++;
                            unitVector = true;
                        }
                        break;
                    }
                case 5:
                    {
                        double temp = 2.0 * (AbsoluteSum(n, x) / (3.0 * n));
                        if (temp > est)
                        {
                            for (int i = 0; i < n; i++)
                                v[i] = x[i];
                            est = temp;
                        }
                        kase = 0;
                        return;
                    }
            }
            if (unitVector)
            {
                for (int i = 0; i < n; i++)
                    x[i] = 0.0;
                x[isave[1] - 1] = 1.0;
                kase = 1;
                isave[0] = 3;
                return;
            }
            // Iteration complete: the final stage uses the alternating-sign vector.
            double altsgn = 1.0;
            for (int i = 0; i < n; i++)
            {
                x[i] = altsgn * (1.0 + (double)i / (n - 1));
                altsgn = -altsgn;
            }
            kase = 1;
            isave[0] = 5;
        }

        /// <summary>
        /// IDAMAX: the one-based index of the entry of x with the largest absolute value.
        /// </summary>
        private static int IndexOfMaxAbs(int n, Array1D<double> x)
        {
            if (n < 1) return 0;
            int index = 1;
            double max = Math.Abs(x[0]);
            for (int i = 1; i < n; i++)
                if (Math.Abs(x[i]) > max)
                {
                    index = i + 1;
                    max = Math.Abs(x[i]);
                }
            return index;
        }

        /// <summary>
        /// DASUM: the sum of the absolute values of the first n entries of x.
        /// </summary>
        private static double AbsoluteSum(int n, Array1D<double> x)
        {
            double sum = 0.0;
            for (int i = 0; i < n; i++)
                sum += Math.Abs(x[i]);
            return sum;
        }
        /// <summary>
        /// DLARTG: generates the plane rotation [cs sn; -sn cs] * [f; g] = [r; 0], with cs &gt;= 0
        /// and r carrying the sign of f; scaled so that no intermediate square overflows.
        /// </summary>
        public static void V(double f, double g, out double cs, out double sn, out double r)
        {
            const double safmin = 2.2250738585072014E-308;
            const double safmax = 1.0 / safmin;
            double rtmin = Math.Sqrt(safmin);
            double rtmax = Math.Sqrt(safmax / 2);
            if (g == 0.0)
            {
                cs = 1.0;
                sn = 0.0;
                r = f;
                return;
            }
            if (f == 0.0)
            {
                cs = 0.0;
                sn = Math.Sign(g) < 0 ? -1.0 : 1.0;
                r = Math.Abs(g);
                return;
            }
            double f1 = Math.Abs(f);
            double g1 = Math.Abs(g);
            if (f1 > rtmin && f1 < rtmax && g1 > rtmin && g1 < rtmax)
            {
                double d = Math.Sqrt(f * f + g * g);
                cs = f1 / d;
                r = f < 0 ? -d : d;
                sn = g / r;
            }
            else
            {
                double u = Math.Min(safmax, Math.Max(safmin, Math.Max(f1, g1)));
                double fs = f / u;
                double gs = g / u;
                double d = Math.Sqrt(fs * fs + gs * gs);
                cs = Math.Abs(fs) / d;
                r = f < 0 ? -d : d;
                sn = gs / r;
                r *= u;
            }
        }

        /// <summary>
        /// The factor DLASCL and ZLASCL apply in one pass to multiply by cto / cfrom without
        /// overflow or underflow; done is false while more passes are needed. cfrom and cto are
        /// updated to what remains to be applied.
        /// </summary>
        private static double ScaleStep(ref double cfrom, ref double cto, out bool done)
        {
            double smlnum = DLAMCH('S');
            double bignum = 1.0 / smlnum;
            double cfrom1 = cfrom * smlnum;
            if (cfrom1 == cfrom)
            {
                // cfrom is an infinity: the quotient is signed zero or NaN, as it should be.
                done = true;
                return cto / cfrom;
            }
            double cto1 = cto / bignum;
            if (cto1 == cto)
            {
                // cto is zero or an infinity: multiply by cto itself.
                done = true;
                cfrom = 1.0;
                return cto;
            }
            if (Math.Abs(cfrom1) > Math.Abs(cto) && cto != 0.0)
            {
                done = false;
                cfrom = cfrom1;
                return smlnum;
            }
            if (Math.Abs(cto1) > Math.Abs(cfrom))
            {
                done = false;
                cto = cto1;
                return bignum;
            }
            done = true;
            return cto / cfrom;
        }

        /// <summary>
        /// The rows of column j that DLASCL and ZLASCL scale for the storage type: 'G' full,
        /// 'L' lower triangle, 'U' upper triangle, 'H' upper Hessenberg, 'B' lower half and 'Q'
        /// upper half of a symmetric band matrix, 'Z' a band matrix in LU band storage.
        /// </summary>
        private static void ScaledRows(char type, int kl, int ku, int m, int n, int j, out int first, out int last)
        {
            switch (type)
            {
                case 'L': first = j; last = m - 1; break;
                case 'U': first = 0; last = Math.Min(j, m - 1); break;
                case 'H': first = 0; last = Math.Min(j + 1, m - 1); break;
                case 'B': first = 0; last = Math.Min(kl, n - 1 - j); break;
                case 'Q': first = Math.Max(ku - j, 0); last = ku; break;
                case 'Z': first = Math.Max(kl + ku - j, kl); last = Math.Min(2 * kl + ku, kl + ku + m - 1 - j); break;
                default: first = 0; last = m - 1; break;
            }
        }

        /// <summary>
        /// The argument checks of DLASCL and ZLASCL: info = -1 for an unknown type, -4 for a zero
        /// or NaN cfrom, -5 for a NaN cto.
        /// </summary>
        private static int CheckScaleArguments(char type, double cfrom, double cto)
        {
            if ("GLUHBQZ".IndexOf(type) < 0) return -1;
            if (cfrom == 0.0 || double.IsNaN(cfrom)) return -4;
            if (double.IsNaN(cto)) return -5;
            return 0;
        }

        /// <summary>
        /// DLASCL: multiplies the m by n matrix a (stored as type says, see ScaledRows) by
        /// cto / cfrom, in steps that neither overflow nor underflow.
        /// </summary>
        public static void O(char type, int kl, int ku, double cfrom, double cto, int m, int n, Array2D<double> a, out int info)
        {
            type = char.ToUpperInvariant(type);
            info = CheckScaleArguments(type, cfrom, cto);
            if (info != 0 || n == 0 || m == 0) return;
            bool done;
            do
            {
                double mul = ScaleStep(ref cfrom, ref cto, out done);
                for (int j = 0; j < n; j++)
                {
                    ScaledRows(type, kl, ku, m, n, j, out int first, out int last);
                    for (int i = first; i <= last; i++)
                        a[i, j] *= mul;
                }
            } while (!done);
        }

        /// <summary>
        /// ZLASCL: DLASCL for a complex matrix.
        /// </summary>
        public static void O(char type, int kl, int ku, double cfrom, double cto, int m, int n, Array2D<DoubleComplex> a, out int info)
        {
            type = char.ToUpperInvariant(type);
            info = CheckScaleArguments(type, cfrom, cto);
            if (info != 0 || n == 0 || m == 0) return;
            bool done;
            do
            {
                double mul = ScaleStep(ref cfrom, ref cto, out done);
                for (int j = 0; j < n; j++)
                {
                    ScaledRows(type, kl, ku, m, n, j, out int first, out int last);
                    for (int i = first; i <= last; i++)
                        a[i, j] = a[i, j] * mul;
                }
            } while (!done);
        }
            /// <summary>
        /// DLAPY3: sqrt(x^2 + y^2 + z^2) after dividing by the largest magnitude, so the squares
        /// cannot overflow; 0 when all three are zero.
        /// </summary>
        internal static double AB(double x, double y, double z)
        {
            double xabs = Math.Abs(x);
            double yabs = Math.Abs(y);
            double zabs = Math.Abs(z);
            double w = Math.Max(xabs, Math.Max(yabs, zabs));
            if (w == 0.0)
                return xabs + yabs + zabs;
            return w * Math.Sqrt((xabs / w) * (xabs / w) + (yabs / w) * (yabs / w) + (zabs / w) * (zabs / w));
        }
    }
}
