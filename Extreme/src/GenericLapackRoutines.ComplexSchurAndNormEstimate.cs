using System;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;
using Extreme.Mathematics.LinearAlgebra.Implementation;
using Extreme.Collections;

namespace Extreme
{
    internal partial class GenericLapackRoutines<A>
    {
        public static void O(MatrixOperationSide side, MatrixTriangle uplo, TransposeOperation trans, Int32 rowCount, Int32 columnCount, Array2D<Complex<A>> a, Array1D<Complex<A>> tau, Array2D<Complex<A>> c, Array1D<Complex<A>> work, Int32 lwork, out Int32 info)
        {
            info = 0;
            bool left = false;
            bool lquery = false;
            bool upper = false;
            Int32 rowOffset = 0;
            Int32 columnOffset = 0;
            Int32 iinfo = 0;
            Int32 lwkopt = 0;
            Int32 mi = 0;
            Int32 nb = 0;
            Int32 ni = 0;
            Int32 nq = 0;
            Int32 nw = 0;
            Int32 lda = a.LeadingDimension;
            Int32 ldc = c.LeadingDimension;

            info = 0;
            left = (side == MatrixOperationSide.Left);
            upper = (uplo == MatrixTriangle.Upper);
            // A workspace length of -1 means a size query. Only work[0] is filled in, and the
            // routine returns before touching C.
            lquery = (lwork == -(1));
            if (left)
            {
                nq = rowCount;
                nw = columnCount;
            }
            else
            {
                nq = columnCount;
                nw = rowCount;
            }
            if (!(left || side == MatrixOperationSide.Right)) info = -(1);
            else if (!(upper || uplo == MatrixTriangle.Lower)) info = -(2);
            else if (!(trans == TransposeOperation.None || trans == TransposeOperation.ConjugateTranspose)) info = -(3);
            else if (!(rowCount >= 0)) info = -(4);
            else if (!(columnCount >= 0)) info = -(5);
            else if (!(lda >= Math.Max(1, nq))) info = -(7);
            else if (!(ldc >= Math.Max(1, rowCount))) info = -(10);
            else if (!(lwork >= Math.Max(1, nw) || lquery))
                info = -(12);
            if (info == 0)
            {
                if (upper)
                {
                    if (left) nb = Ilaenv(1, "ZUNMQL", Extreme.Mathematics.LinearAlgebra.Implementation.ManagedLapack.ToLapackChar(side).ToString() + Extreme.Mathematics.LinearAlgebra.Implementation.ManagedLapack.ToLapackChar(trans).ToString(), rowCount - 1, columnCount, rowCount - 1, -1);
                    else nb = Ilaenv(1, "ZUNMQL", Extreme.Mathematics.LinearAlgebra.Implementation.ManagedLapack.ToLapackChar(side).ToString() + Extreme.Mathematics.LinearAlgebra.Implementation.ManagedLapack.ToLapackChar(trans).ToString(), rowCount, columnCount - 1, columnCount - 1, -1);
                }
                else
                {
                    if (left) nb = Ilaenv(1, "ZUNMQR", Extreme.Mathematics.LinearAlgebra.Implementation.ManagedLapack.ToLapackChar(side).ToString() + Extreme.Mathematics.LinearAlgebra.Implementation.ManagedLapack.ToLapackChar(trans).ToString(), rowCount - 1, columnCount, rowCount - 1, -1);
                    else nb = Ilaenv(1, "ZUNMQR", Extreme.Mathematics.LinearAlgebra.Implementation.ManagedLapack.ToLapackChar(side).ToString() + Extreme.Mathematics.LinearAlgebra.Implementation.ManagedLapack.ToLapackChar(trans).ToString(), rowCount, columnCount - 1, columnCount - 1, -1);
                }
                // The optimal workspace is one block of nb vectors per row or column of the side
                // not being transformed. For example, nw = 100 and nb = 32 give 3200.
                lwkopt = Math.Max(1, nw) * nb;
                work[0] = Operations<Complex<A>>.FromInt32(lwkopt);
            }
            // Argument errors are reported through the error handler with the position of the bad
            // argument, which is the negated info.
            if (info != 0)
                CoreImplementations<A>.Blas.XERBLA("ZUNMTR", -info);
            else if (lquery) return;
            else if (rowCount == 0 || columnCount == 0 || nq == 1)
            {
                work[0] = Operations<Complex<A>>.FromInt32(1);
            }
            else
            {
                if (left)
                {
                    mi = rowCount - 1;
                    ni = columnCount;
                }
                else
                {
                    mi = rowCount;
                    ni = columnCount - 1;
                }
                // In the upper case the reflectors start in the second column of a, so a.From(0,
                // 1) is passed and C is used whole.
                if (upper)
                    ZUNMQL(side, trans, mi, ni, nq - (1), a.From(0, (1)), tau, c, work, lwork, out iinfo);
                else
                {
                    // In the lower case the reflectors start one row down in a. The first row of C
                    // (left) or first column of C (right) is skipped, which is why only mi by ni
                    // of C is touched.
                    if (left)
                    {
                        rowOffset = 1;
                        columnOffset = 0;
                    }
                    else
                    {
                        rowOffset = 0;
                        columnOffset = 1;
                    }
                    Unmqr(side, trans, mi, ni, nq - (1), a.From((1), (0)), tau, c.From(rowOffset, columnOffset), work, lwork, out iinfo);
                }
                work[0] = Operations<Complex<A>>.FromInt32(lwkopt);
            }
        }

        public static void Z(char job, char compz, Int32 order, Int32 ilo, Int32 ihi, Array2D<Complex<A>> h, Array1D<Complex<A>> eigenvalues, Array2D<Complex<A>> z, Array1D<Complex<A>> work, Int32 lwork, out Int32 info)
        {
            info = 0;
            Array2D<Complex<A>> hl = new Array2D<Complex<A>>(49, 49);
            Array1D<Complex<A>> workl = new Array1D<Complex<A>>(49);
            Int32 kbot = 0;
            Int32 nmin = 0;
            bool initz = false;
            bool lquery = false;
            bool wantt = false;
            bool wantz = false;
            Int32 ldh = h.LeadingDimension;
            Int32 ldz = z.LeadingDimension;

            wantt = (job == 'S');
            initz = (compz == 'I');
            wantz = initz || (compz == 'V');
            work[0] = new Complex<A>(Operations<A>.FromInt32(Math.Max(1, order)), Operations<A>.Zero);
            lquery = (lwork == -(1));
            info = 0;
            if (!(job == 'E' || wantt)) info = -(1);
            else if (!(compz == 'N' || wantz)) info = -(2);
            else if (!(order >= 0)) info = -(3);
            else if (!(ilo >= 1))
                info = -(4);
            else if (ilo > Math.Max(1, order))
                info = -(4);
            else if (!(ihi >= Math.Min(ilo, order))) info = -(5);
            else if (ihi > order) info = -(5);
            else if (!(ldh >= Math.Max(1, order))) info = -(7);
            else if (!(ldz >= 1 && (!wantz || ldz >= Math.Max(1, order)))) info = -(10);
            else if (!(lwork >= Math.Max(1, order) || lquery))
                info = -(12);
            if (info != 0)
                CoreImplementations<A>.Blas.XERBLA("ZHSEQR", -info);
            else if (order == 0)
            {
                return;
            }
            else if (lquery)
            {
                V(wantt, wantz, order, ilo, ihi, h, eigenvalues, ilo, ihi, z, work, lwork, out info);
                work[0] = new Complex<A>(Operations<A>.Max(work[0].Re, Operations<A>.FromInt32(Math.Max(1, order))), Operations<A>.Zero);
            }
            else
            {
                // A stride of ldh + 1 walks the diagonal. Eigenvalues outside ilo..ihi are taken
                // directly from the diagonal entries, because those rows are already split off.
                if (ilo > 1) CoreImplementations<A>.Blas.Copy(ilo - 1, h.VectorFrom(0, 0, ldh + 1), eigenvalues);
                if (ihi < order) CoreImplementations<A>.Blas.Copy(order - ihi, h.VectorFrom(ihi, ihi, ldh + 1), eigenvalues.From(ihi));
                // With compz 'I', z is reset to the identity before any transformation is
                // accumulated into it.
                if (initz) O(MatrixTriangle.Both, order, order, Complex<A>.Zero, Complex<A>.One, z);
                if (ilo == ihi)
                {
                    eigenvalues[ilo - 1] = h[ilo - 1, ilo - 1];
                }
                else
                {
                    nmin = Ilaenv(12, "ZHSEQR", job.ToString() + compz.ToString(), order, ilo, ihi, lwork);
                    // The crossover size is never below 11, whatever the tuning call returns.
                    // Matrices at or below it use the small-matrix routine first.
                    nmin = Math.Max(11, nmin);
                    if (order > nmin)
                        V(wantt, wantz, order, ilo, ihi, h, eigenvalues, ilo, ihi, z, work, lwork, out info);
                    else
                    {
                        ZLAHQR(wantt, wantz, order, ilo, ihi, h, eigenvalues, ilo, ihi, z, out info);
                        if (info > 0)
                        {
                            // A positive info from the small-matrix routine is the row at which it
                            // stopped. The retry covers only rows ilo to kbot.
                            kbot = info;
                            // For matrices smaller than 49, the fallback routine is run on a
                            // zero-padded 49 by 49 copy instead of h itself. Its results are
                            // copied back only when the Schur form is wanted or the fallback
                            // failed too.
                            if (order >= 49)
                            {
                                V(wantt, wantz, order, ilo, kbot, h, eigenvalues, ilo, ihi, z, work, lwork, out info);
                            }
                            else
                            {
                                O(MatrixTriangle.Both, order, order, h, hl);
                                // This clears the entry just below the copied block, so the
                                // padding cannot couple to it. The copied part keeps its own
                                // eigenvalues.
                                hl[order, order - (1)] = Complex<A>.Zero;
                                // This zeroes every column from order to 48, so the padded part of
                                // hl stays zero whatever the new array held.
                                O(MatrixTriangle.Both, 49, 49 - order, Complex<A>.Zero, Complex<A>.Zero, hl.From(0, order));
                                V(wantt, wantz, 49, ilo, kbot, hl, eigenvalues, ilo, ihi, z, workl, 49, out info);
                                if (wantt || info != 0) O(MatrixTriangle.Both, order, order, hl, h);
                            }
                        }
                    }
                    // Only entries below the first subdiagonal are cleared: an (order-2) square
                    // lower block starting at row 2, column 0. The subdiagonal itself is left as
                    // the solver left it.
                    if ((wantt || info != 0) && order > 2) O(MatrixTriangle.Lower, order - 2, order - 2, Complex<A>.Zero, Complex<A>.Zero, h.From(2, 0));
                    // The reported workspace is never less than max(1, order), even if the solver
                    // asked for less.
                    work[0] = new Complex<A>(Operations<A>.Max(Operations<A>.FromInt32(Math.Max(1, order)), work[0].Re), Operations<A>.Zero);
                }
            }
        }

        /// <summary>
        /// This is a reverse-communication estimator. When it returns with kase 1 or 2, the caller
        /// must replace x with the product of the matrix (kase 1) or its transpose (kase 2) and
        /// call again. kase 0 means est is final. isave[0] holds the step to resume, isave[1] is a
        /// 1-based index, and isave[2] is the iteration count.
        /// </summary>
        public static void O(Int32 n, Array1D<A> v, Array1D<A> x, Array1D<Int32> isgn, ref A est, ref Int32 kase, Array1D<Int32> isave)
        {
            Int32 index = 0;
            Int32 jlast = 0;
            A altsgn = Operations<A>.Zero;
            A estold = Operations<A>.Zero;
            A temp = Operations<A>.Zero;
            bool unitVector = false;
            if (kase == 0)
            {
                // The first vector has every entry 1/n; for example, n = 4 gives 0.25 each.
                ArrayKernels.O<A>(n, Operations<A>.Divide.Invoke(Operations<A>.One, Operations<A>.FromInt32.Invoke(n)), x);
                kase = (1);
                isave[0] = 1;
                return;
            }
            if (isave[0] == 2)
            {
                // isave[1] is stored 1-based, which is why 1 is subtracted wherever it is used as
                // an index.
                isave[1] = CoreImplementations<A>.Blas.AbsoluteMaxIndex(n, x) + 1;
                isave[2] = 2;
                unitVector = true;
            }
            else if (isave[0] == 3)
            {
                CoreImplementations<A>.Blas.Copy(n, x, v);
                estold = est;
                est = CoreImplementations<A>.Blas.OneNorm(n, v);
                bool signsChanged = false;
                for (index = 0; index < n; index++)
                {
                    if (Extreme.Mathematics.LinearAlgebra.Implementation.ManagedLapack.RoundToInt32(Extreme.Mathematics.LinearAlgebra.Implementation.ManagedLapack.CopySign(Operations<A>.One, x[index])) != isgn[index])
                    {
                        signsChanged = true;
                        break;
                    }
                }
                // Iteration stops when no sign changed or the estimate did not grow, because a
                // repeated sign pattern gives no new information.
                if (signsChanged && !Operations<A>.LessThanOrEqual.Invoke(est, estold))
                {
                    for (index = 0; index < n; index++)
                    {
                        x[index] = Extreme.Mathematics.LinearAlgebra.Implementation.ManagedLapack.CopySign(Operations<A>.One, x[index]);
                        isgn[index] = Extreme.Mathematics.LinearAlgebra.Implementation.ManagedLapack.RoundToInt32(x[index]);
                    }
                    kase = (2);
                    isave[0] = 4;
                    return;
                }
            }
            else if (isave[0] == 4)
            {
                jlast = isave[1] - (1);
                isave[1] = CoreImplementations<A>.Blas.AbsoluteMaxIndex(n, x) + 1;
                // Another unit vector is tried only while the position of the largest entry gives
                // a different value and fewer than 5 iterations have run.
                if (Operations<A>.NotEqualTo.Invoke(x[jlast], Operations<A>.Abs(x[isave[1] - 1])) && isave[2] < 5)
                {
                    isave[2]++;
                    unitVector = true;
                }
            }
            else if (isave[0] == 5)
            {
                // The extra estimate is 2·‖x‖₁/(3n). It replaces est only when it is larger, and v
                // is updated with it.
                temp = Operations<A>.Multiply.Invoke(Operations<A>.FromInt32(2), Operations<A>.Divide.Invoke(CoreImplementations<A>.Blas.OneNorm(n, x), Operations<A>.FromInt32(3 * n)));
                if (Operations<A>.GreaterThan.Invoke(temp, est))
                {
                    CoreImplementations<A>.Blas.Copy(n, x, v);
                    est = temp;
                }
                kase = 0;
                return;
            }
            else
            {
                // For n = 1 the product is a single number, so its absolute value is the exact
                // norm.
                if (n == 1)
                {
                    v[0] = x[0];
                    est = Operations<A>.Abs(v[0]);
                    kase = 0;
                    return;
                }
                est = CoreImplementations<A>.Blas.OneNorm(n, x);
                for (index = 0; index < n; index++)
                {
                    x[index] = Extreme.Mathematics.LinearAlgebra.Implementation.ManagedLapack.CopySign(Operations<A>.One, x[index]);
                    isgn[index] = Extreme.Mathematics.LinearAlgebra.Implementation.ManagedLapack.RoundToInt32(x[index]);
                }
                kase = (2);
                isave[0] = 2;
                return;
            }
            if (unitVector)
            {
                ArrayKernels.O<A>(n, Operations<A>.Zero, x);
                x[isave[1] - (1)] = Operations<A>.One;
                kase = (1);
                isave[0] = 3;
            }
            else
            {
                altsgn = Operations<A>.One;
                for (index = 0; index < n; index++)
                {
                    // This is the alternating test vector. Entry i is ±(1 + i/(n-1)); for example,
                    // n = 3 gives 1, -1.5, 2. It needs n > 1, which the early return for n = 1
                    // guarantees.
                    x[index] = Operations<A>.Multiply.Invoke(altsgn, Operations<A>.Add.Invoke(Operations<A>.One, Operations<A>.Divide.Invoke(Operations<A>.FromInt32.Invoke(index), Operations<A>.FromInt32(n - (1)))));
                    altsgn = Operations<A>.Negate.Invoke(altsgn);
                }
                kase = (1);
                isave[0] = 5;
            }
        }
    }
}
