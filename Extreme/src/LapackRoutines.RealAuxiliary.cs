using System;
using Extreme.Collections;
using Extreme.Mathematics;

namespace Extreme
{
    internal partial class LapackRoutines
    {
        /// <summary>
        /// DLACN2: estimates the 1-norm of a square matrix by reverse communication. The caller
        /// starts with kase = 0 and, while kase is returned non-zero, overwrites x with A * x
        /// (kase 1) or A' * x (kase 2) and calls again; est then holds the estimate and v the
        /// vector with est = norm(A * v) / norm(v). isgn holds the sign pattern and isave the
        /// state between calls (one-based indices, as ZLACN2).
        /// </summary>
        public static void DLACN2(int n, Array1D<double> v, Array1D<double> x, Array1D<int> isgn, ref double est, ref int kase, Array1D<int> isave)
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
        /// ZLASCL: DLASCL for a complex matrix.
        /// </summary>
        public static void ZLASCL(char type, int kl, int ku, double cfrom, double cto, int m, int n, Array2D<DoubleComplex> a, out int info)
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
        /// DRSCL: multiplies the first n entries of x by 1/a without overflow or underflow in
        /// forming the reciprocal.
        /// </summary>
        public static void DRSCL(int n, double a, ArraySlice<double> x)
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
    }
}
