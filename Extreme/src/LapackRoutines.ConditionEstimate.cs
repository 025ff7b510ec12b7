using System;
using Extreme.Collections;
using Extreme.Mathematics;

namespace Extreme
{
    internal partial class LapackRoutines
    {
        /// <summary>
        /// ZDRSCL: multiplies the first n entries of x by 1/a without overflow or underflow in
        /// forming the reciprocal.
        /// </summary>
        public static void ZDRSCL(int n, double a, ArraySlice<DoubleComplex> x)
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
        /// ICMAX1: the one-based index of the entry of x with the largest modulus.
        /// </summary>
        private static int ICMAX1(int n, ArraySlice<DoubleComplex> x)
        {
            if (n < 1) return 0;
            int index = 1;
            double max = DoubleComplex.Abs(x[0]);
            for (int i = 1; i < n; i++)
            {
                double value = DoubleComplex.Abs(x[i]);
                if (value > max)
                {
                    index = i + 1;
                    max = value;
                }
            }
            return index;
        }

        /// <summary>
        /// DZSUM1: the sum of the moduli of the first n entries of x.
        /// </summary>
        private static double DZSUM1(int n, ArraySlice<DoubleComplex> x)
        {
            double sum = 0.0;
            for (int i = 0; i < n; i++)
                sum += DoubleComplex.Abs(x[i]);
            return sum;
        }

        /// <summary>
        /// ZLACN2: estimates the 1-norm of a square complex matrix by reverse communication. The
        /// caller starts with kase = 0 and, while kase is returned non-zero, overwrites x with
        /// A * x (kase 1) or A' * x (kase 2) and calls again; est then holds the estimate and v
        /// the vector with est = norm(A * v) / norm(v). isave keeps the state between calls.
        /// </summary>
        public static void ZLACN2(int n, Array1D<DoubleComplex> v, Array1D<DoubleComplex> x, ref double est, ref int kase, Array1D<int> isave)
        {
            const int itmax = 5;
            double safmin = DLAMCH('S');
            if (kase == 0)
            {
                for (int i = 0; i < n; i++)
                    x[i] = new DoubleComplex(1.0 / n, 0.0);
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
                        est = DoubleComplex.Abs(v[0]);
                        kase = 0;
                        return;
                    }
                    est = DZSUM1(n, x);
                    Normalize(n, x, safmin);
                    kase = 2;
                    isave[0] = 2;
                    return;
                case 2:
                    isave[1] = ICMAX1(n, x);
                    isave[2] = 2;
                    unitVector = true;
                    break;
                case 3:
                    {
                        for (int i = 0; i < n; i++)
                            v[i] = x[i];
                        double estold = est;
                        est = DZSUM1(n, v);
                        if (est <= estold)
                            break;
                        Normalize(n, x, safmin);
                        kase = 2;
                        isave[0] = 4;
                        return;
                    }
                case 4:
                    {
                        int jlast = isave[1];
                        isave[1] = ICMAX1(n, x);
                        if (DoubleComplex.Abs(x[jlast - 1]) != DoubleComplex.Abs(x[isave[1] - 1]) && isave[2] < itmax)
                        {
                            isave[2]++;
                            unitVector = true;
                        }
                        break;
                    }
                case 5:
                    {
                        double temp = 2.0 * (DZSUM1(n, x) / (3.0 * n));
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
                    x[i] = DoubleComplex.Zero;
                x[isave[1] - 1] = DoubleComplex.One;
                kase = 1;
                isave[0] = 3;
                return;
            }
            // Iteration complete: the final stage uses the alternating-sign vector.
            double altsgn = 1.0;
            for (int i = 0; i < n; i++)
            {
                x[i] = new DoubleComplex(altsgn * (1.0 + (double)i / (n - 1)), 0.0);
                altsgn = -altsgn;
            }
            kase = 1;
            isave[0] = 5;
        }

        /// <summary>
        /// Replaces each entry of x by x / |x|, or by 1 where |x| is not above safmin.
        /// </summary>
        private static void Normalize(int n, Array1D<DoubleComplex> x, double safmin)
        {
            for (int i = 0; i < n; i++)
            {
                double absxi = DoubleComplex.Abs(x[i]);
                x[i] = absxi > safmin ? new DoubleComplex(x[i].Re / absxi, x[i].Im / absxi) : DoubleComplex.One;
            }
        }
    }
}
