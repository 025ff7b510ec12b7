using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;
using Extreme.Mathematics.Implementation;
using static Extreme.Mathematics.LinearAlgebra.Implementation.ManagedLapack;

namespace Extreme
{
    internal partial class LapackRoutines
    {
        /// <summary>
        /// Forms C = A*B for a real rows-by-rows A and a complex rows-by-columns B by running two
        /// real products, one on the real parts and one on the imaginary parts. Work must hold at
        /// least 2*rows*columns doubles: the first half is the real copy of B, the second half
        /// receives the product.
        /// </summary>
        public static void V(int rows, int columns, Array2D<double> a, Array2D<DoubleComplex> b,
                             Array2D<DoubleComplex> c, Array1D<double> work)
        {
            LinearAlgebraOperations<double, DoubleComplex> operations = CoreImplementations.LinearAlgebra;
            if (rows == 0 || columns == 0) return;

            for (int j = 0; j < columns; j++)
            {
                Array1D<DoubleComplex> column = b.Column(j);
                for (int i = 0; i < rows; i++)
                    work[j * rows + i] = column[i].Re;
            }

            // The product goes to the second half of work so it does not overlap the input copy
            // held in the first half.
            int offset = rows * columns;
            operations.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.None, rows, columns, rows,
                1d, a, work.AsArray2DFrom(0, rows), 0d, work.AsArray2DFrom(offset, rows));
            // This pass writes only real parts into C; the imaginary parts are filled in by the
            // second pass below.
            for (int j = 0; j < columns; j++)
            {
                Array1D<DoubleComplex> column = c.Column(j);
                for (int i = 0; i < rows; i++)
                    column[i] = new DoubleComplex(work[offset + j * rows + i]);
            }

            // Overwrites the first half of work with the imaginary parts. The real result has
            // already been copied into C, so reusing the buffer loses nothing.
            for (int j = 0; j < columns; j++)
            {
                Array1D<DoubleComplex> column = b.Column(j);
                for (int i = 0; i < rows; i++)
                    work[j * rows + i] = column[i].Im;
            }

            operations.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.None, rows, columns, rows,
                1d, a, work.AsArray2DFrom(0, rows), 0d, work.AsArray2DFrom(offset, rows));
            for (int j = 0; j < columns; j++)
            {
                Array1D<DoubleComplex> column = c.Column(j);
                for (int i = 0; i < rows; i++)
                    column[i] = new DoubleComplex(column[i].Re, work[offset + j * rows + i]);
            }
        }

        /// <summary>
        /// Permutes the columns of x in place, following the cycles of a one-based permutation.
        /// Entries are negated on entry to mark them unvisited and become positive again once
        /// handled, so the permutation array is restored when the method returns. Every entry must
        /// lie between 1 and columns.
        /// </summary>
        public static void O(bool forward, int rows, int columns, Array2D<DoubleComplex> x, Array1D<int> permutation)
        {
            if (columns <= 1) return;

            for (int i = 0; i < columns; i++)
                permutation[i] = -permutation[i];

            // In the forward direction, column i ends up holding the column that was originally at
            // permutation[i]-1. Each cycle is walked by swapping neighbouring columns along it.
            if (forward)
            {
                for (int i = 0; i < columns; i++)
                {
                    if (permutation[i] > 0) continue;
                    int j = i;
                    permutation[j] = -permutation[j];
                    int next = permutation[j] - 1;
                    // The loop stops at the first entry that is already positive, which is where
                    // the cycle closes back on its start.
                    while (permutation[next] <= 0)
                    {
                        ArrayKernels.Z<DoubleComplex>(rows, x.Column(j), x.Column(next));
                        permutation[next] = -permutation[next];
                        j = next;
                        next = permutation[next] - 1;
                    }
                }
            }
            else
            {
                // In the backward direction, every swap in a cycle goes through column i, which
                // applies the inverse of the forward move.
                for (int i = 0; i < columns; i++)
                {
                    Array1D<DoubleComplex> column = x.Column(i);
                    if (permutation[i] > 0) continue;
                    permutation[i] = -permutation[i];
                    int j = permutation[i] - 1;
                    while (j != i)
                    {
                        ArrayKernels.Z<DoubleComplex>(rows, column, x.Column(j));
                        permutation[j] = -permutation[j];
                        j = permutation[j] - 1;
                    }
                }
            }
        }

        /// <summary>
        /// Computes the unitary rotations U, V and Q for a 2x2 triangular pair (A, B) in a complex
        /// generalized SVD step. A and B are upper triangular when upper is true and lower
        /// triangular otherwise. Diagonal entries are real, and only the off-diagonal entry is
        /// complex.
        /// </summary>
        public static void O(bool upper, double a1, DoubleComplex a2, double a3,
                             double b1, DoubleComplex b2, double b3, out double csu, out DoubleComplex snu,
                             out double csv, out DoubleComplex snv, out double csq, out DoubleComplex snq)
        {
            csu = 0;
            snu = DoubleComplex.Zero;
            csv = 0;
            snv = DoubleComplex.Zero;
            csq = 0;
            snq = DoubleComplex.Zero;
            double s1, s2, snr, csr, snl, csl;
            DoubleComplex r;
            // abs1 is stored in a shared field the first time it is needed and is reused on later
            // calls.
            if (agv == null) agv = Cabs1;
            var abs1 = agv;
            if (upper)
            {
                double a = a1 * b3;
                double d = a3 * b1;
                // This is the off-diagonal entry of the product, whose modulus feeds the real 2x2
                // SVD. d1 is its unit phase, or 1 when the entry is zero, so no division by zero
                // happens.
                DoubleComplex b = (a2 * b1) - (a1 * b2);
                double fb = DoubleComplex.Abs(b);
                DoubleComplex d1 = new DoubleComplex(1d);
                if (fb != 0) d1 = b / fb;

                V(a, fb, d, out s1, out s2, out snr, out csr, out snl, out csl);
                // Whichever row of U*A and V*B is better conditioned decides how the rotation is
                // built. When both cosines are the smaller ones, the other row is used, to avoid
                // cancellation.
                if (Math.Abs(csl) >= Math.Abs(snl) || Math.Abs(csr) >= Math.Abs(snr))
                {
                    double ua11r = csl * a1;
                    DoubleComplex ua12 = (csl * a2) + (d1 * snl * a3);
                    double vb11r = csr * b1;
                    DoubleComplex vb12 = (csr * b2) + (d1 * snr * b3);
                    double aua12 = (Math.Abs(csl) * abs1(a2)) + (Math.Abs(snl) * Math.Abs(a3));
                    double avb12 = (Math.Abs(csr) * abs1(b2)) + (Math.Abs(snr) * Math.Abs(b3));
                    // If one transformed row is exactly zero, Q is taken from the other row alone.
                    // The ratio test further down would divide by zero in that case.
                    if (Math.Abs(ua11r) + abs1(ua12) == 0)
                    {
                        O(-new DoubleComplex(vb11r), DoubleComplex.Conjugate(vb12), out csq, out snq, out r);
                    }
                    else
                    {
                        if (Math.Abs(vb11r) + abs1(vb12) == 0)
                        {
                            O(-new DoubleComplex(ua11r), DoubleComplex.Conjugate(ua12), out csq, out snq, out r);
                        }
                        else
                        {
                            // Otherwise Q comes from the row whose off-diagonal part is smaller
                            // relative to its size, because that row gives the more accurate
                            // rotation.
                            if ((aua12 / (Math.Abs(ua11r) + abs1(ua12))) <= (avb12 / (Math.Abs(vb11r) + abs1(vb12))))
                            {
                                O(-new DoubleComplex(ua11r), DoubleComplex.Conjugate(ua12), out csq, out snq, out r);
                            }
                            else
                            {
                                O(-new DoubleComplex(vb11r), DoubleComplex.Conjugate(vb12), out csq, out snq, out r);
                            }
                        }
                    }

                    csu = csl;
                    snu = -(d1 * snl);
                    csv = csr;
                    snv = -(d1 * snr);
                }
                else
                {
                    DoubleComplex ua21 = -(DoubleComplex.Conjugate(d1) * snl * a1);
                    DoubleComplex ua22 = (-(DoubleComplex.Conjugate(d1) * snl * a2)) + (csl * a3);
                    DoubleComplex vb21 = -(DoubleComplex.Conjugate(d1) * snr * b1);
                    DoubleComplex vb22 = (-(DoubleComplex.Conjugate(d1) * snr * b2)) + (csr * b3);
                    double aua22 = (Math.Abs(snl) * abs1(a2)) + (Math.Abs(csl) * Math.Abs(a3));
                    double avb22 = (Math.Abs(snr) * abs1(b2)) + (Math.Abs(csr) * Math.Abs(b3));
                    if ((abs1(ua21) + abs1(ua22)) == 0)
                    {
                        O(-DoubleComplex.Conjugate(vb21), DoubleComplex.Conjugate(vb22), out csq, out snq, out r);
                    }
                    else
                    {
                        if ((abs1(vb21) + DoubleComplex.Abs(vb22)) == 0)
                        {
                            O(-DoubleComplex.Conjugate(ua21), DoubleComplex.Conjugate(ua22), out csq, out snq, out r);
                        }
                        else
                        {
                            if ((aua22 / (abs1(ua21) + abs1(ua22))) <= (avb22 / (abs1(vb21) + abs1(vb22))))
                            {
                                O(-DoubleComplex.Conjugate(ua21), DoubleComplex.Conjugate(ua22), out csq, out snq, out r);
                            }
                            else
                            {
                                O(-DoubleComplex.Conjugate(vb21), DoubleComplex.Conjugate(vb22), out csq, out snq, out r);
                            }
                        }
                    }

                    // In this branch the sine and cosine trade places, which swaps the rows of the
                    // rotation to match the row that was used.
                    csu = snl;
                    snu = d1 * csl;
                    csv = snr;
                    snv = d1 * csr;
                }
            }
            else
            {
                double a = a1 * b3;
                double d = a3 * b1;
                // For the lower triangular case the off-diagonal entry sits in the second row. The
                // steps mirror the upper case, with the conjugate phase applied.
                DoubleComplex c = (a2 * b3) - (a3 * b2);
                double fc = DoubleComplex.Abs(c);
                DoubleComplex d1 = new DoubleComplex(1d);
                if (fc != 0) d1 = c / fc;

                V(a, fc, d, out s1, out s2, out snr, out csr, out snl, out csl);
                if (Math.Abs(csr) >= Math.Abs(snr) || Math.Abs(csl) >= Math.Abs(snl))
                {
                    DoubleComplex ua21 = (-(d1 * snr * a1)) + (csr * a2);
                    double ua22r = csr * a3;
                    DoubleComplex vb21 = (-(d1 * snl * b1)) + (csl * b2);
                    double vb22r = csl * b3;
                    double aua21 = (Math.Abs(snr) * Math.Abs(a1)) + (Math.Abs(csr) * abs1(a2));
                    double avb21 = (Math.Abs(snl) * Math.Abs(b1)) + (Math.Abs(csl) * abs1(b2));
                    if ((abs1(ua21) + Math.Abs(ua22r)) == 0)
                    {
                        O(new DoubleComplex(vb22r), vb21, out csq, out snq, out r);
                    }
                    else
                    {
                        if ((abs1(vb21) + Math.Abs(vb22r)) == 0)
                        {
                            O(new DoubleComplex(ua22r), ua21, out csq, out snq, out r);
                        }
                        else
                        {
                            if ((aua21 / (abs1(ua21) + Math.Abs(ua22r))) <= (avb21 / (abs1(vb21) + Math.Abs(vb22r))))
                            {
                                O(new DoubleComplex(ua22r), ua21, out csq, out snq, out r);
                            }
                            else
                            {
                                O(new DoubleComplex(vb22r), vb21, out csq, out snq, out r);
                            }
                        }
                    }

                    csu = csr;
                    snu = -(DoubleComplex.Conjugate(d1) * snr);
                    csv = csl;
                    snv = -(DoubleComplex.Conjugate(d1) * snl);
                }
                else
                {
                    DoubleComplex ua11 = DoubleComplexOperations.Add(
                        (DoubleComplex)(csr * a1), DoubleComplex.Conjugate(d1) * snr * a2);
                    DoubleComplex ua12 = DoubleComplex.Conjugate(d1) * snr * a3;
                    DoubleComplex vb11 = DoubleComplexOperations.Add(
                        (DoubleComplex)(csl * b1), DoubleComplex.Conjugate(d1) * snl * b2);
                    DoubleComplex vb12 = DoubleComplex.Conjugate(d1) * snl * b3;
                    double aua11 = (Math.Abs(csr) * Math.Abs(a1)) + (Math.Abs(snr) * abs1(a2));
                    double avb11 = (Math.Abs(csl) * Math.Abs(b1)) + (Math.Abs(snl) * abs1(b2));
                    if ((abs1(ua11) + abs1(ua12)) == 0)
                    {
                        O(vb12, vb11, out csq, out snq, out r);
                    }
                    else
                    {
                        if ((abs1(vb11) + abs1(vb12)) == 0)
                        {
                            O(ua12, ua11, out csq, out snq, out r);
                        }
                        else
                        {
                            if ((aua11 / (abs1(ua11) + abs1(ua12))) <= (avb11 / (abs1(vb11) + abs1(vb12))))
                            {
                                O(ua12, ua11, out csq, out snq, out r);
                            }
                            else
                            {
                                O(vb12, vb11, out csq, out snq, out r);
                            }
                        }
                    }

                    csu = snr;
                    snu = DoubleComplex.Conjugate(d1) * csr;
                    csv = snl;
                    snv = DoubleComplex.Conjugate(d1) * csl;
                }
            }
        }

        /// <summary>
        /// Estimates the smallest singular value of the count-by-2 matrix [x y], which measures how
        /// nearly x and y are dependent. A zero result means the vectors are parallel. Both x and y
        /// are overwritten.
        /// </summary>
        public static void O(int count, ArraySlice<
                                           DoubleComplex> x, ArraySlice<DoubleComplex> y, out double ssmin)
        {
            ssmin = 0;
            Extreme.Mathematics.Implementation.LinearAlgebraOperations<
                                                double, DoubleComplex> operations = Extreme.Mathematics.CoreImplementations.LinearAlgebra;
            double ssmax = 0;
            DoubleComplex a11 = DoubleComplex.Zero;
            DoubleComplex a12 = DoubleComplex.Zero;
            DoubleComplex a22 = DoubleComplex.Zero;
            DoubleComplex c = DoubleComplex.Zero;
            DoubleComplex tau = DoubleComplex.Zero;
            var xValues = x.AsArray1D();
            var incx = x.Stride;
            var yValues = y.AsArray1D();
            var incy = y.Stride;
            // With a single row, the two columns always span at most rank 1, so the smallest
            // singular value is zero.
            if (count <= 1)
            {
                ssmin = 0;
                return;
            }

            // A Householder reflector reduces x to a11 times e1. Its leading entry is then set to
            // one so that x holds the reflector vector used for the update below.
            ZLARFG(count, ref xValues.Values[x.GetIndex(0)], xValues.From(incx, incx), out tau);
            a11 = xValues[0];
            xValues[0] = DoubleComplex.One;
            // Applying the reflector to y takes the form y -= conj(tau)*(x^H y)*x. The conjugate
            // multiply with tau gives that coefficient.
            c = -DoubleComplexOperations.ConjugateMultiply(tau, operations.ConjugateDotProduct(count, x, y));
            operations.MultiplyAndAddInPlace(count, c, x, y);
            // A second reflector, built on y from the second element onward, leaves the 2x2 upper
            // triangle [a11 a12; 0 a22]. Its singular values are the same as those of [x y].
            ZLARFG(count - 1, ref yValues.Values[y.GetIndex(incy)], yValues.From(2 * incy, incy), out tau);
            a12 = yValues[0];
            a22 = yValues[incy];
            DLAS2(
                DoubleComplex.Abs(a11), DoubleComplex.Abs(a12), DoubleComplex.Abs(a22), out ssmin, out ssmax);
        }
    }
}
