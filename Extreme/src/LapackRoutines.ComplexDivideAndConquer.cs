using System;
using System.Linq;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;
using Extreme.Mathematics.Implementation;

namespace Extreme
{
    partial class LapackRoutines
    {
        /* ZLAED0 computes all eigenvalues and corresponding eigenvectors of a */
        /* symmetric tridiagonal matrix using the divide and conquer method. */

        /* Arguments: */
        /* ========== */

        /* qSize        :i: The number of rows of the matrix q. qSize >= Max(0, n). */
        /* n            :i: The dimension of the symmetric tridiagonal matrix.  n >= 0. */
        /* diagonal     :r: (n) On entry, the diagonal elements of the tridiagonal matrix. */
        /* On exit, the eigenvalues in ascending order. */
        /* offDiagonal  :r: (n-1) On entry, the off-diagonal elements of the tridiagonal matrix. */
        /* On exit, offDiagonal has been destroyed. */
        /* q            :c: On entry, the unitary matrix used to reduce the original matrix */
        /* to tridiagonal form. On exit, q contains the eigenvectors. */
        /* qStore       :c: Used to store parts of the eigenvector matrix when the */
        /* updating matrix multiplies take place. */
        /* ldqs         :i: The leading dimension of qStore.  ldqs >= Max(1, n). */
        /* work         :r: Real workspace. */
        /* intWork      :i: Integer workspace. */
        /* info         :i: = 0:  successful exit. */
        /* < 0: the argument with that index had an illegal value. */
        /* > 0: an error occurred while working on a submatrix; info encodes */
        /* the submatrix index and its size. */
        public static void O(
           int qSize, int n, Array1D<double> diagonal,
           Array1D<double> offDiagonal, Array2D<DoubleComplex> q, Array2D<DoubleComplex> qStore,
           int ldqs, Array1D<double> work, Array1D<int> intWork, out int info)
        {

            int currentLevel = 0, currentProblem = 0, current = 0, i = 0, givensColumn = 0, givensNumber = 0, givensPointer = 0, indexQ = 0, permutation = 0, permutationPointer = 0, qOffset = 0, qPointer = 0, workRemainder = 0, j = 0,
                k = 0, logN = 0, subStart = 0, matrixSize = 0, cutPoint = 0, smallSize = 0, subMinus1 = 0, splitCount = 0, lastMerge = 0, subMatrix = 0, lastSubProblem = 0, levels = 0;
            double logValue = 0d;
            LinearAlgebraOperations<double, DoubleComplex> la = CoreImplementations.LinearAlgebra;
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
                diagonal[subMinus1] = diagonal[subMinus1] - Math.Abs(offDiagonal[subMinus1]);
                diagonal[subMatrix] = diagonal[subMatrix] - Math.Abs(offDiagonal[subMinus1]);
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
            for (i = -1; i <= lastSubProblem;i++)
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
            la.Copy(n, (ArraySlice<double>)work, diagonal);
        }

        /* Applies a sequence of plane rotations to a complex matrix. */

        /* Arguments: */
        /* ========== */

        /* side    :i: */
        /* Specifies whether the plane rotation matrix P is applied to */
        /* the matrix on the left or the right. */
        /* = Left:  compute A:= P*A */
        /* = Right: compute A:= A*P**T */
        /* pivot   :i: */
        /* Specifies the plane for which P is a plane rotation */
        /* matrix. */
        /* = 'V':  Variable pivot, the plane (k,k+1) */
        /* = 'T':  Top pivot, the plane (1,k+1) */
        /* = 'B':  Bottom pivot, the plane (k,z) */
        /* direct  :i: */
        /* Specifies whether P is a forward or backward sequence of */
        /* plane rotations. */
        /* = 'F':  Forward, P = P(z-1)*...*P(1)*P(0) */
        /* = 'B':  Backward, P = P(1)*P(2)*...*P(z-1) */
        /* rows    :i: The number of rows of the matrix.  If rows is 0, an immediate */
        /* return is effected. */
        /* columns :i: The number of columns of the matrix.  If columns is 0, an */
        /* immediate return is effected. */
        /* cosines, sines :r: cosines(i) and sines(i) contain the cosine and sine that define */
        /* the matrix Pk.  The two components are stored separately. */
        /* matrix  :c: (input/output) On entry, the rows by columns matrix A. */
        /* On exit, A is overwritten by P*A or A*P**T. */
        public static void O(
           MatrixOperationSide side, char pivot, char direct,
           int rows, int columns, Array1D<double> cosines,
           Array1D<double> sines, Array2D<DoubleComplex> matrix)
        {

            int j = 0, info = 0, i = 0;
            double cosine = 0d, sine = 0d;
            DoubleComplex temp = DoubleComplex.Zero;
            int ldm = matrix.LeadingDimension;
            info = 0;
            ArraySlice<DoubleComplex> row;
            Array1D<DoubleComplex> column;
            // Checks run in order and record the 1-based position of the first bad argument. The
            // matrix leading dimension is argument 9.
            if (!(side == MatrixOperationSide.Right || side == MatrixOperationSide.Left))
            {
                info = 1;
            }
            else if (!(pivot == 'V' || pivot == 'T' || pivot == 'B'))
            {
                info = 2;
            }
            else if ((direct != 'F' && direct != 'B'))
            {
                info = 3;
            }
            else if (rows < 0)
            {
                info = 4;
            }
            else if (columns < 0)
            {
                info = 5;
            }
            else if (ldm < Math.Max(1, rows))
            {
                info = 9;
            }
            if (info != 0)
            {
                // After reporting the error, nothing is applied to the matrix.
                CoreImplementations.LinearAlgebra.XERBLA("ZLASR ", info);
            }
            else
            {
                if (rows == 0 || columns == 0)
                {
                    return;
                }
                // Every branch skips a rotation whose cosine is exactly 1 and whose sine is
                // exactly 0, since that rotation is the identity. This saves a full row or column
                // pass. Near-identity rotations are still applied.
                if (side == MatrixOperationSide.Left)
                {
                    if (pivot == 'V')
                    {
                        // In the forward direction, rotation i is applied before rotation i+1. In
                        // the backward direction the order is reversed. Rotations that share a row
                        // do not commute, so order matters.
                        if (direct == 'F')
                        {
                            // Variable pivot: rotation i mixes rows i and i+1, using cosines[i]
                            // and sines[i]. That uses rows-1 rotations in total.
                            for (i = 0; i <= rows - 2; i++)
                            {
                                row = matrix.Row(i);
                                cosine = cosines[i];
                                sine = sines[i];
                                if (!(cosine == 1d && sine == 0d))
                                {
                                    for (j = 0; j < columns; j++)
                                    {
                                        // The old value of row i+1 is kept in temp because row i+1
                                        // is overwritten before row i is updated from it.
                                        temp = matrix[i + 1, j];
                                        matrix[i + 1, j] = new DoubleComplex(cosine) * temp
                                            - new DoubleComplex(sine) * row[j];
                                        row[j] = new DoubleComplex(sine) * temp + new DoubleComplex(cosine) * row[j];
                                    }
                                }
                            }
                        }
                        else if (direct == 'B')
                        {
                            for (i = rows - 2; i >= 0; i--)
                            {
                                row = matrix.Row(i);
                                cosine = cosines[i];
                                sine = sines[i];
                                if (!(cosine == 1d && sine == 0d))
                                {
                                    for (j = 0; j < columns; j++)
                                    {
                                        temp = matrix[i + 1, j];
                                        matrix[i + 1, j] = new DoubleComplex(cosine) * temp
                                            - new DoubleComplex(sine) * row[j];
                                        row[j] = new DoubleComplex(sine) * temp + new DoubleComplex(cosine) * row[j];
                                    }
                                }
                            }
                        }
                    }
                    else if (pivot == 'T')
                    {
                        if (direct == 'F')
                        {
                            // Top pivot: rotation i mixes row i with row 0, using cosines[i-1] and
                            // sines[i-1], so the arrays are indexed one below the row.
                            for (i = 1; i < rows; i++)
                            {
                                row = matrix.Row(i);
                                cosine = cosines[i - 1];
                                sine = sines[i - 1];
                                if (!(cosine == 1d && sine == 0d))
                                {
                                    for (j = 0; j < columns; j++)
                                    {
                                        temp = row[j];
                                        row[j] = new DoubleComplex(cosine) * temp
                                            - new DoubleComplex(sine) * matrix[0, j];
                                        matrix[0, j] = new DoubleComplex(sine) * temp + new DoubleComplex(cosine) * matrix[0, j];
                                    }
                                }
                            }
                        }
                        else if (direct == 'B')
                        {
                            for (i = rows - 1; i >= 1; i--)
                            {
                                row = matrix.Row(i);
                                cosine = cosines[i - 1];
                                sine = sines[i - 1];
                                if (!(cosine == 1d && sine == 0d))
                                {
                                    for (j = 0; j < columns; j++)
                                    {
                                        temp = row[j];
                                        row[j] = new DoubleComplex(cosine) * temp
                                            - new DoubleComplex(sine) * matrix[0, j];
                                        matrix[0, j] = new DoubleComplex(sine) * temp + new DoubleComplex(cosine) * matrix[0, j];
                                    }
                                }
                            }
                        }
                    }
                    else if (pivot == 'B')
                    {
                        if (direct == 'F')
                        {
                            // Bottom pivot: rotation i mixes row i with the last row, rows-1, and
                            // reads that row after earlier rotations have updated it.
                            for (i = 0; i <= rows - 2; i++)
                            {
                                row = matrix.Row(i);
                                cosine = cosines[i];
                                sine = sines[i];
                                if (!(cosine == 1d && sine == 0d))
                                {
                                    for (j = 0; j < columns; j++)
                                    {
                                        // Here temp holds the old row i, and the last row is
                                        // updated from it after row i has been overwritten.
                                        temp = row[j];
                                        row[j] = new DoubleComplex(sine) * matrix[rows - 1, j]
                                            + new DoubleComplex(cosine) * temp;
                                        matrix[rows - 1, j] = new DoubleComplex(cosine) * matrix[rows - 1, j]
                                            - new DoubleComplex(sine) * temp;
                                    }
                                }
                            }
                        }
                        else if (direct == 'B')
                        {

                            for (i = rows - 2; i >= 0; i--)
                            {

                                row = matrix.Row(i);
                                cosine = cosines[i];
                                sine = sines[i];
                                if (!(cosine == 1d && sine == 0d))
                                {
                                    for (j = 0; j < columns; j++)
                                    {
                                        temp = row[j];
                                        row[j] = new DoubleComplex(sine) * matrix[rows - 1, j]
                                            + new DoubleComplex(cosine) * temp;
                                        matrix[rows - 1, j] = new DoubleComplex(cosine) * matrix[rows - 1, j]
                                            - new DoubleComplex(sine) * temp;
                                    }
                                }
                            }
                        }
                    }
                }
                else if (side == MatrixOperationSide.Right)
                {
                    // The right-side branches mirror the left-side ones with rows and columns
                    // swapped. This gives A·Pᵀ, so the sign pattern matches the left case with the
                    // roles of the two vectors exchanged.
                    if (pivot == 'V')
                    {
                        if (direct == 'F')
                        {
                            for (i = 0; i <= columns - 2; i++)
                            {
                                column = matrix.Column(i);
                                cosine = cosines[i];
                                sine = sines[i];
                                if (!(cosine == 1d && sine == 0d))
                                {
                                    for (j = 0; j < rows; j++)
                                    {
                                        temp = matrix[j, i + 1];
                                        matrix[j, i + 1] = new DoubleComplex(cosine) * temp
                                            - new DoubleComplex(sine) * column[j];
                                        column[j] = new DoubleComplex(sine) * temp + new DoubleComplex(cosine) * column[j];
                                    }
                                }
                            }
                        }
                        else if (direct == 'B')
                        {
                            for (i = columns - 2; i >= 0; i--)
                            {
                                column = matrix.Column(i);
                                cosine = cosines[i];
                                sine = sines[i];
                                if (!(cosine == 1d && sine == 0d))
                                {
                                    for (j = 0; j < rows; j++)
                                    {
                                        temp = matrix[j, i + 1];
                                        matrix[j, i + 1] = new DoubleComplex(cosine) * temp
                                            - new DoubleComplex(sine) * column[j];
                                        column[j] = new DoubleComplex(sine) * temp + new DoubleComplex(cosine) * column[j];
                                    }
                                }
                            }
                        }
                    }
                    else if (pivot == 'T')
                    {
                        if (direct == 'F')
                        {
                            // Top pivot on the right: column i mixes with column 0, using
                            // coefficients indexed at i-1.
                            for (i = 1; i < columns; i++)
                            {
                                column = matrix.Column(i);
                                cosine = cosines[i - 1];
                                sine = sines[i - 1];
                                if (!(cosine == 1d && sine == 0d))
                                {
                                    for (j = 0; j < rows; j++)
                                    {
                                        temp = column[j];
                                        column[j] = new DoubleComplex(cosine) * temp
                                            - new DoubleComplex(sine) * matrix[j, 0];
                                        matrix[j, 0] = new DoubleComplex(sine) * temp + new DoubleComplex(cosine) * matrix[j, 0];
                                    }
                                }
                            }
                        }
                        else if (direct == 'B')
                        {
                            for (i = columns - 1; i >= 1; i--)
                            {
                                column = matrix.Column(i);
                                cosine = cosines[i - 1];
                                sine = sines[i - 1];
                                if (!(cosine == 1d && sine == 0d))
                                {
                                    for (j = 0; j < rows; j++)
                                    {
                                        temp = column[j];
                                        column[j] = new DoubleComplex(cosine) * temp
                                            - new DoubleComplex(sine) * matrix[j, 0];
                                        matrix[j, 0] = new DoubleComplex(sine) * temp + new DoubleComplex(cosine) * matrix[j, 0];
                                    }
                                }
                            }
                        }
                    }
                    else if (pivot == 'B')
                    {
                        if (direct == 'F')
                        {
                            // Bottom pivot on the right: column i mixes with the last column,
                            // columns-1.
                            for (i = 0; i <= columns - 2; i++)
                            {
                                column = matrix.Column(i);
                                cosine = cosines[i];
                                sine = sines[i];
                                if (!(cosine == 1d && sine == 0d))
                                {
                                    for (j = 0; j < rows; j++)
                                    {
                                        temp = column[j];
                                        column[j] = new DoubleComplex(sine) * matrix[j, columns - 1]
                                            + new DoubleComplex(cosine) * temp;
                                        matrix[j, columns - 1] = new DoubleComplex(cosine) * matrix[j, columns - 1]
                                            - new DoubleComplex(sine) * temp;
                                    }
                                }
                            }
                        }
                        else if (direct == 'B')
                        {

                            for (i = columns - 2; i >= 0; i--)
                            {

                                column = matrix.Column(i);
                                cosine = cosines[i];
                                sine = sines[i];
                                if (!(cosine == 1d && sine == 0d))
                                {
                                    for (j = 0; j < rows; j++)
                                    {
                                        temp = column[j];
                                        column[j] = new DoubleComplex(sine) * matrix[j, columns - 1]
                                            + new DoubleComplex(cosine) * temp;
                                        matrix[j, columns - 1] = new DoubleComplex(cosine) * matrix[j, columns - 1]
                                            - new DoubleComplex(sine) * temp;
                                    }
                                }
                            }
                        }
                    }
                }
            }
        }
    }
}
