using System;
using Extreme.Collections;
using Extreme.Mathematics;

namespace Extreme
{
    /// <summary>
    /// Double forms of GenericLapackRoutines' tridiagonal auxiliaries (DLANST, DLASRT, DLAE2, DLAEV2) and the
    /// complex ZLASET, which the LapackRoutines ports call while GenericLapackRoutines&lt;double&gt; waits for GenericLapackRoutines.MachineConstantsAndGeneralizedSvd.
    /// </summary>
    internal partial class LapackRoutines
    {
        /// <summary>
        /// DLANST: the max-abs, one, infinity or Frobenius norm of the symmetric tridiagonal matrix
        /// with diagonal d and off-diagonal e.
        /// </summary>
        public static double DLANST(MatrixNorm norm, int n, Array1D<double> d, Array1D<double> e)
        {
            double anorm = 0.0;
            if (n <= 0) return anorm;
            if (norm == MatrixNorm.Maximum)
            {
                anorm = Math.Abs(d[n - 1]);
                for (int i = 0; i < n - 1; i++)
                {
                    double sum = Math.Abs(d[i]);
                    if ((anorm < sum) || double.IsNaN(sum)) anorm = sum;
                    sum = Math.Abs(e[i]);
                    if ((anorm < sum) || double.IsNaN(sum)) anorm = sum;
                }
            }
            else if (norm == MatrixNorm.OneNorm || norm == MatrixNorm.InfinityNorm)
            {
                if (n == 1)
                {
                    anorm = Math.Abs(d[0]);
                }
                else
                {
                    anorm = (Math.Abs(d[0]) + Math.Abs(e[0]));
                    double sum = (Math.Abs(e[n - 2]) + Math.Abs(d[n - 1]));
                    if ((anorm < sum) || double.IsNaN(sum)) anorm = sum;
                    for (int i = 1; i < n - 1; i++)
                    {
                        sum = ((Math.Abs(d[i]) + Math.Abs(e[i])) + Math.Abs(e[i - 1]));
                        if ((anorm < sum) || double.IsNaN(sum)) anorm = sum;
                    }
                }
            }
            else
            {
                double scale = 0.0;
                double sum = 1.0;
                if (n > 1)
                {
                    V(n - 1, e, ref scale, ref sum);
                    sum = (((double)(2)) * sum);
                }
                V(n, d, ref scale, ref sum);
                anorm = (scale * Math.Sqrt(sum));
            }
            return anorm;
        }

        /// <summary>
        /// DLASRT: sorts d in increasing (id 'I') or decreasing (id 'D') order.
        /// </summary>
        public static void DLASRT(char id, int n, Array1D<double> d, out int info)
        {
            info = 0;
            int dir = id == 'D' || id == 'd' ? 0 : id == 'I' || id == 'i' ? 1 : -1;
            if (dir == -1) info = -1;
            else if (n < 0) info = -2;
            if (info != 0)
            {
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.XERBLA("DLASRT", -info);
                return;
            }
            for (int i = 1; i < n; i++)
            {
                double value = d[i];
                int j = i - 1;
                while (j >= 0 && (dir == 1 ? (d[j] > value) : (d[j] < value)))
                {
                    d[j + 1] = d[j];
                    j--;
                }
                d[j + 1] = value;
            }
        }

        /// <summary>
        /// This returns the eigenvalues of the symmetric 2×2 matrix [a b; b c]. rt1 has the larger
        /// absolute value.
        /// </summary>
        public static void Z(double a, double b, double c, out double rt1, out double rt2)
        {
            rt1 = 0.0;
            rt2 = 0.0;

            double ab, df, sm, adf, tb, acmx, acmn, rt;
            sm = (a + c);
            df = (a - c);
            adf = Math.Abs(df);
            tb = (b + b);
            ab = Math.Abs(tb);

            if (
                (Math.Abs(a) > Math.Abs(c)))
            {
                acmx = a;
                acmn = c;
            }
            else
            {
                acmx = c;
                acmn = a;
            }

            // compute roots of the equation

            if ((adf > ab))
            {
                // This forms the square root of adf² + ab² by scaling with the larger term, so
                // that squaring cannot overflow.
                rt = (adf * Math.Sqrt((1.0 + Math.Pow((ab / adf), 2))));

            }
            else if ((adf < ab))
            {
                rt = (ab * Math.Sqrt((1.0 + Math.Pow((adf / ab), 2))));
            }
            else
            {
                // Here adf equals ab, so the root is ab·√2. It is zero when both are zero.
                rt = (ab * Math.Sqrt(((double)(2))));
            }

            if ((sm < 0.0))
            {
                rt1 = (((double)(0.5)) * (sm - rt));
                // rt2 is taken as the determinant over rt1 rather than as (sm - rt)/2, which
                // avoids cancellation. The order of the operations limits overflow. For a = 2, b =
                // 1, c = 2 this gives rt1 = 3 and rt2 = 4/3 - 1/3 = 1.
                rt2 = (((acmx / rt1) * acmn) - ((b / rt1) * b));

            }
            else if ((sm > 0.0))
            {
                rt1 = (((double)(0.5)) * (sm + rt));
                rt2 = (((acmx / rt1) * acmn) - ((b / rt1) * b));
            }
            else
            {
                // When the trace is zero the eigenvalues are ±rt/2.
                rt1 = (((double)(0.5)) * rt);
                rt2 = (-(((double)(0.5)) * rt));
            }
        }

        /// <summary>
        /// This returns the same eigenvalues as Z, together with (cs1, sn1), the unit eigenvector
        /// for rt1.
        /// </summary>
        public static void AB(double a, double b, double c, out double rt1, out double rt2, out double cs1, out double sn1)
        {
            rt1 = 0.0;
            rt2 = 0.0;
            cs1 = 0.0;
            sn1 = 0.0;

            int sgn1 = 0;
            int sgn2 = 0;
            double ab = 0.0;
            double acmn = 0.0;
            double acmx = 0.0;
            double acs = 0.0;
            double adf = 0.0;
            double cs = 0.0;
            double ct = 0.0;
            double df = 0.0;
            double rt = 0.0;
            double sm = 0.0;
            double tb = 0.0;
            double tn = 0.0;
            sm = (a + c);
            df = (a - c);
            adf = Math.Abs(df);
            tb = (b + b);
            ab = Math.Abs(tb);

            if ((Math.Abs(a) > Math.Abs(c)))
            {
                acmx = a;
                acmn = c;
            }
            else
            {
                acmx = c;
                acmn = a;
            }

            if ((adf > ab))
                rt = (adf * Math.Sqrt((1.0 + Math.Pow((ab / adf), 2))));
            else if ((adf < ab))
                rt = (ab * Math.Sqrt((1.0 + Math.Pow((adf / ab), 2))));
            else
                rt = (ab * Math.Sqrt(((double)(2))));
            if ((sm < 0.0))
            {
                rt1 = (((double)(0.5)) * (sm - rt));
                sgn1 = -1;
                rt2 = (((acmx / rt1) * acmn) - ((b / rt1) * b));
            }
            else if ((sm > 0.0))
            {
                rt1 = (((double)(0.5)) * (sm + rt));
                sgn1 = 1;
                rt2 = (((acmx / rt1) * acmn) - ((b / rt1) * b));
            }
            else
            {
                rt1 = (((double)(0.5)) * rt);
                rt2 = (-(((double)(0.5)) * rt));
                sgn1 = 1;
            }
            // cs is given the same sign as df so that df and rt add without cancellation.
            if ((df >= 0.0))
            {
                cs = (df + rt);
                sgn2 = 1;
            }
            else
            {
                cs = (df - rt);
                sgn2 = -1;
            }
            acs = Math.Abs(cs);
            // The code divides by whichever of |cs| and |tb| is larger, which keeps the ratio at
            // most 1.
            if ((acs > ab))
            {
                ct = (-(tb / cs));
                sn1 = (1.0 / Math.Sqrt((1.0 + (ct * ct))));
                cs1 = (ct * sn1);
            }
            else
            {
                // b is zero here, so the matrix is already diagonal and the vector is (1, 0).
                if ((ab == 0.0))
                {
                    cs1 = 1.0;
                    sn1 = 0.0;

                }
                else
                {
                    tn = (-(cs / tb));
                    cs1 = (1.0 / Math.Sqrt((1.0 + (tn * tn))));
                    sn1 = (tn * cs1);
                }

            }
            // When the two signs agree, the vector just computed belongs to rt2. Rotating it a
            // quarter turn gives the vector for rt1. For a = 2, b = 1, c = 2, (1, -1)/√2 becomes
            // (1, 1)/√2, which pairs with rt1 = 3.
            if (sgn1 == sgn2)
            {
                tn = cs1;
                cs1 = (-sn1);
                sn1 = tn;
            }
        }

        /// <summary>
        /// ZLASET: DLASET for a complex matrix: sets the strictly upper (uplo Upper), strictly lower (uplo Lower) or all
        /// (otherwise) off-diagonal entries of the m by n matrix a to alpha and its diagonal to beta.
        /// </summary>
        public static void ZLASET(MatrixTriangle uplo, int m, int n, DoubleComplex alpha, DoubleComplex beta, Array2D<DoubleComplex> a)
        {
            if (uplo == MatrixTriangle.Upper)
            {
                for (int j = 1; j < n; j++)
                    for (int i = 0; i < Math.Min(j, m); i++)
                        a[i, j] = alpha;
            }
            else if (uplo == MatrixTriangle.Lower)
            {
                for (int j = 0; j < Math.Min(m, n); j++)
                    for (int i = j + 1; i < m; i++)
                        a[i, j] = alpha;
            }
            else
            {
                for (int j = 0; j < n; j++)
                    for (int i = 0; i < m; i++)
                        a[i, j] = alpha;
            }
            for (int i = 0; i < Math.Min(m, n); i++)
                a[i, i] = beta;
        }
    }
}
