using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;
using Extreme.Mathematics.LinearAlgebra.Implementation;

namespace Extreme
{
    /// <summary>
    /// The divide and conquer for complex eigenvectors that ZSTEDC (GenericLapackRoutines.ComplexDivideAndConquerAndTriangularInverse) calls: ZLAED0 with the
    /// merge ZLAED7, its deflation ZLAED8 and the product ZLACRM, in the form of the double ones
    /// (LapackRoutines.ComplexDivideAndConquer, LapackRoutines.SecularEquation, LapackRoutines.ComplexPanelReductions).
    /// </summary>
    internal partial class GenericLapackRoutines<A>
    {
        /// <summary>
        /// ZLAED0: all eigenvalues and the eigenvectors of a symmetric tridiagonal matrix by
        /// divide and conquer, with q (qSize rows) the unitary matrix of the reduction to
        /// tridiagonal form on entry and the eigenvectors on exit; qStore (ldqs) keeps parts of
        /// the eigenvector matrix during the updates. info &gt; 0 encodes the submatrix that failed.
        /// </summary>
        public static void ZLAED0(int qSize, int n, Array1D<A> diagonal, Array1D<A> offDiagonal, Array2D<Complex<A>> q, Array2D<Complex<A>> qStore, int ldqs, Array1D<A> work, Array1D<int> intWork, out int info)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero, one = Operations<A>.One, two = Operations<A>.FromInt32(2);

                int currentLevel = 0, currentProblem = 0, current = 0, i = 0, givensColumn = 0, givensNumber = 0, givensPointer = 0, indexQ = 0, permutation = 0, permutationPointer = 0, qOffset = 0, qPointer = 0, workRemainder = 0, j = 0, k = 0, logN = 0, subStart = 0, matrixSize = 0, cutPoint = 0, smallSize = 0, subMinus1 = 0, splitCount = 0, lastMerge = 0, subMatrix = 0, lastSubProblem = 0, levels = 0;
            double logValue = 0d;
            var la = CoreImplementations<A>.Blas;
            info = 0;
            int ldq = q.LeadingDimension;
            info = 0;
            // Argument checks run in order and stop at the first failure; info is set to minus the
            // 1-based position of the bad argument, so qStore's dimension ldqs reports as -8 and
            // q's leading dimension as -6.
            if (qSize < Math.Max(0, n))
            {
                info = -1;
            }
            else if (n < 0)
            {
                info = -2;
            }
            else if (ldq < Math.Max(1, n))
            {
                info = -6;
            }
            else if (ldqs < Math.Max(1, n))
            {
                info = -8;
            }
            if (info != 0)
            {
                la.XERBLA("ZLAED0", -info);
                return;
            }
            if (n == 0)
            {
                return;
            }

            // smallSize is the largest subproblem solved directly; the splitting below keeps
            // halving until every leaf is no larger than it.
            smallSize = Ilaenv(9, "ZLAED0", " ", 0, 0, 0, 0);
            intWork[0] = n;
            lastSubProblem = 0;
            levels = 0;
            // Halving walks j downward so that each slot is read before its children overwrite it.
            // Entry j goes to slots 2j and 2j+1, and the larger half, (size+1)/2, goes to the
            // higher slot. For example, 9 splits into 4 and 5.
            while (intWork[lastSubProblem] > smallSize)
            {
                for (j = lastSubProblem; j >= 0; j--)
                {
                    intWork[2 * (j + 1) - 1] = (intWork[j] + 1) / 2;
                    intWork[2 * (j + 1) - 2] = intWork[j] / 2;
                }
                levels++;
                lastSubProblem = 2 * (lastSubProblem + 1) - 1;
            }
            // The leaf sizes are turned into running totals, so intWork[i] becomes the end row
            // (exclusive) of leaf i. For sizes 4 and 5 this gives 4 and 9.
            for (j = 1; j <= lastSubProblem; j++)
            {
                intWork[j] = intWork[j] + intWork[j - 1];
            }
            splitCount = lastSubProblem;
            // Each cut between adjacent leaves subtracts |e| from both diagonal entries next to
            // the cut. That removes the rank-one coupling term, so each leaf becomes an
            // independent tridiagonal block. The merge step adds the coupling back, using the
            // offDiagonal value at the cut.
            for (i = 0; i < splitCount; i++)
            {
                subMatrix = intWork[i];
                subMinus1 = subMatrix - 1;
                diagonal[subMinus1] = sub(diagonal[subMinus1], Operations<A>.Abs(offDiagonal[subMinus1]));
                diagonal[subMatrix] = sub(diagonal[subMatrix], Operations<A>.Abs(offDiagonal[subMinus1]));
            }
            // The integer workspace is split into consecutive regions: the leaf boundaries come
            // first, then indexQ, the permutation and Givens bookkeeping, and the qPointer table.
            // The offsets below must stay consistent with what the merge routine expects.
            indexQ = 4 * n + 3;
            // logN is ceil(log2 n), needed for sizing the per-level arrays. The two integer power
            // checks correct floating-point rounding of the logarithm. For n = 9, log2 is about
            // 3.17, the cast gives 3, and 2^3 < 9 bumps it to 4.
            logValue = Math.Log(n) / Math.Log(2d);
            logN = (int)logValue;
            if ((int)Elementary.Pow(2d, logN) < n) logN++;
            if ((int)Elementary.Pow(2d, logN) < n) logN++;
            permutationPointer = indexQ + n;
            permutation = permutationPointer + n * logN;
            qPointer = permutation + n * logN;
            givensPointer = qPointer + n + 2;
            givensColumn = givensPointer + n * logN;
            givensNumber = 0;
            // The real workspace starts at givensNumber = 0 with the Givens values (2·n·logN
            // entries). The packed leaf eigenvector blocks follow at qOffset, and the free scratch
            // at workRemainder comes after n² + 1 more entries.
            qOffset = givensNumber + 2 * n * logN;
            workRemainder = qOffset + (int)Elementary.Pow(n, 2) + 1;
            // The pointer tables start at 1 because stored offsets are 1-based. Entry
            // qPointer+current+1 is later computed as the previous offset plus size², so blocks
            // pack back to back.
            for (i = -1; i <= lastSubProblem; i++)
            {
                intWork[permutationPointer + i + 1] = 1;
                intWork[givensPointer + i + 1] = 1;
            }
            intWork[qPointer] = 1;
            current = 0;
            // The loop runs from -1 so that the first leaf, which starts at row 0 and has no entry
            // before it, is handled by the same body.
            for (i = -1; i < splitCount; i++)
            {
                if (i + 1 == 0)
                {
                    subMatrix = 0;
                    matrixSize = intWork[0];
                }
                else
                {
                    subMatrix = intWork[i];
                    matrixSize = intWork[i + 1] - intWork[i];
                }
                // subStart turns the 1-based qPointer entry into a 0-based position inside the
                // packed block area of work.
                subStart = qOffset + intWork[qPointer + current] - 1;
                // The leaf is solved in place. Its eigenvectors go into the packed square block in
                // work, and the eigenvalues overwrite its part of diagonal.
                V('I', matrixSize, diagonal.From(subMatrix), offDiagonal.From(subMatrix), work.AsArray2DFrom(subStart, matrixSize), work, out info);
                // The leaf eigenvectors are multiplied into the matching columns of q, and the
                // result goes into qStore. Later merges read from qStore, not q.
                O(qSize, matrixSize, q.From(0, subMatrix), work.AsArray2DFrom(subStart, matrixSize), qStore.From(0, subMatrix), work.From(workRemainder));
                intWork[qPointer + current + 1] = intWork[qPointer + current] + (int)Elementary.Pow(matrixSize, 2);
                current++;
                // A leaf failure is encoded as (subMatrix+1)·(n+1) + subMatrix + matrixSize, so
                // the caller can recover both the start and the size of the failing submatrix.
                if (info > 0)
                {
                    info = (subMatrix + 1) * (n + 1) + subMatrix + matrixSize;
                    return;
                }
                // Inside each leaf, indexQ receives local 1-based positions 1..size. This is the
                // identity ordering before any merge sorts eigenvalues.
                k = 1;
                for (j = subMatrix; j < intWork[i + 1]; j++)
                {
                    intWork[indexQ + j] = k;
                    k++;
                }
            }
            currentLevel = 1;
            // Each pass merges adjacent pairs of subproblems and halves their count, until one
            // problem covers all n rows. currentLevel counts passes from 1 and indexes the
            // per-level bookkeeping.
            while (lastSubProblem + 1 > 1)
            {
                lastMerge = lastSubProblem + -1;
                for (i = -1; i < lastMerge; i = i + 2)
                {
                    // For the first pair, the boundaries are read directly. For later pairs, the
                    // span runs from the end of the previous pair. cutPoint is then taken as half
                    // the span, which relies on the two halves being equal or differing by the one
                    // row that the halving gave to the upper half.
                    if (i + 1 == 0)
                    {
                        subMatrix = 0;
                        matrixSize = intWork[1];
                        cutPoint = intWork[0];
                        currentProblem = 0;
                    }
                    else
                    {
                        subMatrix = intWork[i];
                        matrixSize = intWork[i + 2] - intWork[i];
                        cutPoint = matrixSize / 2;
                        currentProblem++;
                    }
                    // The coupling passed in is the off-diagonal entry at the cut. It is the same
                    // magnitude that was subtracted from the two diagonal entries before the
                    // leaves were solved.
                    ZLAED7(matrixSize, cutPoint, qSize, levels, currentLevel, currentProblem, diagonal.From(subMatrix), qStore.From(0, subMatrix), offDiagonal[subMatrix + cutPoint - 1], intWork.From(indexQ + subMatrix), work.From(qOffset), intWork.From(qPointer), intWork.From(permutationPointer), intWork.From(permutation), intWork.From(givensPointer), intWork.AsArray2DFrom(givensColumn, 2), work.AsArray2DFrom(givensNumber, 2), q.Column(subMatrix), work.From(workRemainder), intWork.From(lastSubProblem + 1), out info);
                    if (info > 0)
                    {
                        info = (subMatrix + 1) * (n + 1) + subMatrix + matrixSize;
                        return;
                    }
                    // The merged pair's end boundary is written into slot (i+1)/2, compacting the
                    // boundary list in place for the next level. Writes never get ahead of reads,
                    // since (i+1)/2 ≤ i+2.
                    intWork[(i + 1) / 2] = intWork[i + 2];
                }
                lastSubProblem = (lastSubProblem + 1) / 2 - 1;
                currentLevel++;
            }
            // indexQ holds 1-based positions that put the eigenvalues in ascending order. Values
            // and vectors are gathered through it: eigenvalues into work, and eigenvector columns
            // from qStore into q.
            for (i = 0; i < n; i++)
            {
                j = intWork[indexQ + i] - 1;
                work[i] = diagonal[j];
                la.Copy(qSize, qStore.Column(j), q.Column(i));
            }
            // This copy goes last because diagonal is read through the permutation in the gather
            // loop and cannot be overwritten until that loop finishes.
            la.Copy(n, (ArraySlice<A>)work, diagonal);
        }

        /// <summary>
        /// ZLAED8: sorts the two halves of the merge and deflates: eigenvalues whose z entry is
        /// negligible, or that a rotation can merge with a neighbour, move to the end. k returns
        /// the number of non-deflated eigenvalues (dlamda, w hold them for the secular equation);
        /// the columns of the complex q are permuted and rotated alike through q2, and perm,
        /// givptr, givcol and givnum record what was done for DLAEDA (one-based).
        /// </summary>
        public static void ZLAED8(out int k, int n, int qsiz, Array2D<Complex<A>> q, Array1D<A> d, ref A rho, int cutpnt, Array1D<A> z, Array1D<A> dlamda, Array2D<Complex<A>> q2, Array1D<A> w, Array1D<int> indxp, Array1D<int> indx, Array1D<int> indxq, Array1D<int> perm, out int givptr, Array2D<int> givcol, Array2D<A> givnum, out int info)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero, one = Operations<A>.One, two = Operations<A>.FromInt32(2);
            k = 0;
            info = 0;
            givptr = 0;
            if (n < 0)
                info = -2;
            else if (qsiz < n)
                info = -3;
            else if (q.LeadingDimension < Math.Max(1, n))
                info = -5;
            else if (cutpnt < Math.Min(1, n) || cutpnt > n)
                info = -8;
            else if (q2.LeadingDimension < Math.Max(1, n))
                info = -12;
            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("ZLAED8", -info);
                return;
            }
            if (n == 0) return;

            int n1 = cutpnt;
            int n2 = n - n1;
            if (lt(rho, zero))
            {
                for (int j = n1; j < n; j++)
                    z[j] = Operations<A>.Negate(z[j]);
            }

            // Normalize z so that norm(z) = 1.
            A t = div(one, Operations<A>.Sqrt(two));
            for (int j = 0; j < n; j++)
            {
                indx[j] = j + 1;
                z[j] = mul(z[j], t);
            }
            rho = Operations<A>.Abs(mul(two, rho));

            // Sort the eigenvalues into increasing order.
            for (int i = cutpnt; i < n; i++)
                indxq[i] = indxq[i] + cutpnt;
            for (int i = 0; i < n; i++)
            {
                dlamda[i] = d[indxq[i] - 1];
                w[i] = z[indxq[i] - 1];
            }
            DLAMRG(n1, n2, dlamda, 1, 1, indx);
            for (int i = 0; i < n; i++)
            {
                d[i] = dlamda[indx[i] - 1];
                z[i] = w[indx[i] - 1];
            }

            // The allowable deflation tolerance.
            int imax = CoreImplementations<A>.Blas.AbsoluteMaxIndex(n, z) + 1;
            int jmax = CoreImplementations<A>.Blas.AbsoluteMaxIndex(n, d) + 1;
            A eps = DLAMCH('E');
            A tol = mul(mul(Operations<A>.FromInt32(8), eps), Operations<A>.Abs(d[jmax - 1]));

            // If the rank-one modifier is small enough, only reorganize q so that its columns
            // correspond with the entries of d.
            if (le(mul(rho, Operations<A>.Abs(z[imax - 1])), tol))
            {
                k = 0;
                for (int j = 0; j < n; j++)
                {
                    perm[j] = indxq[indx[j] - 1];
                    for (int i = 0; i < qsiz; i++)
                        q2[i, j] = q[i, perm[j] - 1];
                }
                for (int j = 0; j < n; j++)
                    for (int i = 0; i < qsiz; i++)
                        q[i, j] = q2[i, j];
                return;
            }

            // Equal eigenvalues deflate: as each is found, a rotation turns the eigensubspace so
            // that one component of z becomes zero. Indices below are one-based.
            int k2 = n + 1;
            int jlam = 0;
            int jj;
            for (jj = 1; jj <= n; jj++)
            {
                if (le(mul(rho, Operations<A>.Abs(z[jj - 1])), tol))
                {
                    // Deflate due to a small z component.
                    k2 = k2 - 1;
                    indxp[k2 - 1] = jj;
                    if (jj == n) goto Sort;
                }
                else
                {
                    jlam = jj;
                    break;
                }
            }
            while (true)
            {
                jj = jj + 1;
                if (jj > n) break;
                if (le(mul(rho, Operations<A>.Abs(z[jj - 1])), tol))
                {
                    // Deflate due to a small z component.
                    k2 = k2 - 1;
                    indxp[k2 - 1] = jj;
                }
                else
                {
                    // Check whether the eigenvalues are close enough to deflate.
                    A s = z[jlam - 1];
                    A c = z[jj - 1];
                    A tau = Operations<A>.Hypot(c, s);
                    t = sub(d[jj - 1], d[jlam - 1]);
                    c = div(c, tau);
                    s = div(Operations<A>.Negate(s), tau);
                    if (le(Operations<A>.Abs(mul(mul(t, c), s)), tol))
                    {
                        // Deflation is possible.
                        z[jj - 1] = tau;
                        z[jlam - 1] = zero;

                        // Record the rotation.
                        givptr = givptr + 1;
                        givcol[0, givptr - 1] = indxq[indx[jlam - 1] - 1];
                        givcol[1, givptr - 1] = indxq[indx[jj - 1] - 1];
                        givnum[0, givptr - 1] = c;
                        givnum[1, givptr - 1] = s;
                        ZROT(qsiz, q.Column(indxq[indx[jlam - 1] - 1] - 1), q.Column(indxq[indx[jj - 1] - 1] - 1), c, new Complex<A>(s));
                        t = add(mul(mul(d[jlam - 1], c), c), mul(mul(d[jj - 1], s), s));
                        d[jj - 1] = add(mul(mul(d[jlam - 1], s), s), mul(mul(d[jj - 1], c), c));
                        d[jlam - 1] = t;
                        k2 = k2 - 1;
                        int i = 1;
                        while (true)
                        {
                            if (k2 + i <= n)
                            {
                                if (lt(d[jlam - 1], d[indxp[k2 + i - 1] - 1]))
                                {
                                    indxp[k2 + i - 2] = indxp[k2 + i - 1];
                                    indxp[k2 + i - 1] = jlam;
                                    i = i + 1;
                                    continue;
                                }
                                indxp[k2 + i - 2] = jlam;
                            }
                            else
                                indxp[k2 + i - 2] = jlam;
                            break;
                        }
                        jlam = jj;
                    }
                    else
                    {
                        k = k + 1;
                        w[k - 1] = z[jlam - 1];
                        dlamda[k - 1] = d[jlam - 1];
                        indxp[k - 1] = jlam;
                        jlam = jj;
                    }
                }
            }

            // Record the last eigenvalue.
            k = k + 1;
            w[k - 1] = z[jlam - 1];
            dlamda[k - 1] = d[jlam - 1];
            indxp[k - 1] = jlam;

        Sort:
            // The non-deflated eigenvalues and vectors go into the first k slots of dlamda and q2,
            // the deflated ones into the last n - k.
            for (int j = 0; j < n; j++)
            {
                int jp = indxp[j];
                dlamda[j] = d[jp - 1];
                perm[j] = indxq[indx[jp - 1] - 1];
                for (int i = 0; i < qsiz; i++)
                    q2[i, j] = q[i, perm[j] - 1];
            }

            // The deflated eigenvalues and their vectors go back into the last n - k slots of d
            // and q.
            if (k < n)
            {
                for (int j = k; j < n; j++)
                {
                    d[j] = dlamda[j];
                    for (int i = 0; i < qsiz; i++)
                        q[i, j] = q2[i, j];
                }
            }
        }

        /// <summary>
        /// ZLAED7: merges two solved halves (cut at cutpnt) of a tridiagonal problem of size n
        /// in the divide and conquer of ZLAED0: forms the z vector (DLAEDA), deflates (ZLAED8),
        /// solves the secular equation (DLAED9), multiplies the complex eigenvectors q (qsiz
        /// rows) by the new real ones (ZLACRM), and returns in indxq the permutation that sorts d.
        /// qstore, qptr, prmptr, perm, givptr, givcol and givnum keep what the next levels need.
        /// work (qsiz by n complex), rwork and iwork are scratch.
        /// </summary>
        public static void ZLAED7(int n, int cutpnt, int qsiz, int tlvls, int curlvl, int curpbm, Array1D<A> d, Array2D<Complex<A>> q, A rho, Array1D<int> indxq, Array1D<A> qstore, Array1D<int> qptr, Array1D<int> prmptr, Array1D<int> perm, Array1D<int> givptr, Array2D<int> givcol, Array2D<A> givnum, Array1D<Complex<A>> work, Array1D<A> rwork, Array1D<int> iwork, out int info)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero, one = Operations<A>.One, two = Operations<A>.FromInt32(2);
            info = 0;
            if (n < 0)
                info = -1;
            else if (Math.Min(1, n) > cutpnt || n < cutpnt)
                info = -2;
            else if (qsiz < n)
                info = -3;
            else if (q.LeadingDimension < Math.Max(1, n))
                info = -9;
            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("ZLAED7", -info);
                return;
            }
            if (n == 0) return;

            // Offsets in rwork and iwork of the arrays DLAED8 and DLAED9 use.
            int iz = 0;
            int idlmda = iz + n;
            int iw = idlmda + n;
            int iq = iw + n;
            int indx = 0;
            int indxc = indx + n;
            int coltyp = indxc + n;
            int indxp = coltyp + n;

            // The z vector: the last row of q1 and the first row of q2. curr is the
            // zero-based position of this subproblem in the pointer arrays.
            int ptr = 1 + (1 << tlvls);
            for (int i = 1; i <= curlvl - 1; i++)
                ptr = ptr + (1 << (tlvls - i));
            int curr = ptr + curpbm - 1;
                O(n, tlvls, curlvl, curpbm, prmptr, perm, givptr, givcol, givnum, qstore, qptr, rwork.From(iz), rwork.From(iz + n), out info);

            // For the final problem the stored data are no longer needed, so this level's data
            // overwrite the storage used before.
            if (curlvl == tlvls)
            {
                qptr[curr] = 1;
                prmptr[curr] = 1;
                givptr[curr] = 1;
            }

            // Sort and deflate the eigenvalues.
                ZLAED8(out int k, n, qsiz, q, d, ref rho, cutpnt, rwork.From(iz), rwork.From(idlmda), work.AsArray2DFrom(0, qsiz), rwork.From(iw), iwork.From(indxp), iwork.From(indx), indxq, perm.From(prmptr[curr] - 1), out int rotations, givcol.From(0, givptr[curr] - 1), givnum.From(0, givptr[curr] - 1), out info);
            givptr[curr + 1] = rotations;
            prmptr[curr + 1] = prmptr[curr] + n;
            givptr[curr + 1] = givptr[curr + 1] + givptr[curr];

            // Solve the secular equation.
            if (k != 0)
            {
                    DLAED9(k, 1, k, n, d, rwork.AsArray2DFrom(iq, k), rho, rwork.From(idlmda), rwork.From(iw), qstore.AsArray2DFrom(qptr[curr] - 1, k), out info);
                O(qsiz, k, work.AsArray2DFrom(0, qsiz), qstore.AsArray2DFrom(qptr[curr] - 1, k), q, rwork.From(iq));
                qptr[curr + 1] = qptr[curr] + k * k;
                if (info != 0) return;

                // The permutation that sorts d.
                DLAMRG(k, n - k, d, 1, -1, indxq);
            }
            else
            {
                qptr[curr + 1] = qptr[curr];
                for (int i = 0; i < n; i++)
                    indxq[i] = i + 1;
            }
        }

        /// <summary>

        /// <summary>
        /// ZLACRM: c = a * b for the complex rows by columns matrix a and the real square matrix b
        /// (order columns), through the real and imaginary parts in work (2 rows columns entries).
        /// c must not overlap a.
        /// </summary>
        public static void O(int rows, int columns, Array2D<Complex<A>> a, Array2D<A> b, Array2D<Complex<A>> c, Array1D<A> work)
        {
            var blas = CoreImplementations<A>.Blas;
            if (rows == 0 || columns == 0) return;
            // work holds one component of a (rows by columns) and then that component times b.
            int offset = rows * columns;
            for (int j = 0; j < columns; j++)
                for (int i = 0; i < rows; i++)
                    work[j * rows + i] = a[i, j].Re;
            blas.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.None, rows, columns, columns, Operations<A>.One,
                work.AsArray2DFrom(0, rows), b, Operations<A>.Zero, work.AsArray2DFrom(offset, rows));
            for (int j = 0; j < columns; j++)
                for (int i = 0; i < rows; i++)
                    c[i, j] = new Complex<A>(work[offset + j * rows + i]);
            for (int j = 0; j < columns; j++)
                for (int i = 0; i < rows; i++)
                    work[j * rows + i] = a[i, j].Im;
            blas.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.None, rows, columns, columns, Operations<A>.One,
                work.AsArray2DFrom(0, rows), b, Operations<A>.Zero, work.AsArray2DFrom(offset, rows));
            for (int j = 0; j < columns; j++)
                for (int i = 0; i < rows; i++)
                    c[i, j] = new Complex<A>(c[i, j].Re, work[offset + j * rows + i]);
        }
    }
}
