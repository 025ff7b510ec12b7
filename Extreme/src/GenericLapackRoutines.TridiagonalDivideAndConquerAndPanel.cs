using System;
using Extreme.Mathematics;
using Extreme.Mathematics.LinearAlgebra;
using Extreme.Mathematics.Generic;
using Extreme.Collections;

namespace Extreme
{
    internal partial class GenericLapackRoutines<A>
    {
        public static void DLAED0(int icompq, int qsiz, int n, Array1D<A> d, Array1D<A> e, Array2D<A> q, Array2D<A> qstore,
            int ldqs, Array1D<A> work, Array1D<int> iwork, out int info)
        {
            info = 0;
            int i = 0, blockSize = 0, row = 0, curprb = 0, nextRow = 0, spm2 = 0, msd2 = 0, spm1 = 0, iqptr = 0, iperm = 0, iprmpt = 0,
                iwrem = 0, j = 0, igivcl = 0, igivnm = 0, igivpt = 0, curlvl = 0, lgn = 0, iq = 0, k = 0, curr = 0, smlsiz = 0, lastBlock = 0, tlvls, indxq = 0;
            A temp = Operations<A>.Zero;
            int ldq = q.LeadingDimension;
            info = 0;
            // Negative codes name the offending argument. qsiz is checked only when icompq == 1.
            if (!(icompq >= 0 && !(icompq > 2))) info = -1;
            else if (!(icompq != 1 || !(qsiz < Math.Max(0, n)))) info = -2;
            else if (!(n >= 0)) info = -3;
            else if (!(ldq >= Math.Max(1, n))) info = -7;
            else if (!(ldqs >= Math.Max(1, n))) info = -9;
            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("DLAED0", -info);
                return;
            }
            // With n=0 there is nothing to compute, and no workspace is touched.
            if (n == 0) return;
            smlsiz = GenericLapackRoutines<A>.Ilaenv(9, "DLAED0", " ", 0, 0, 0, 0);
            iwork[0] = n;
            lastBlock = 0;
            tlvls = 0;
            // Halve every block size until none exceeds the threshold from Z. Each half is written
            // as ceil then floor to slots 2i+1 and 2i, going downward so no size is overwritten
            // before it is read. For example, n=10 with threshold 4 gives [5,5] and then
            // [2,3,2,3]. tlvls counts the levels.
            while (!(iwork[lastBlock] <= smlsiz))
            {
                for (j = lastBlock; !(j < 0); j--)
                {
                    iwork[(2 * (j + 1)) - 1] = (iwork[j] + 1) / 2;
                    iwork[2 * (j + 1) - 2] = iwork[j] / 2;
                }
                tlvls++;
                lastBlock = (2 * (lastBlock + 1)) - 1;
            }
            // Prefix sums turn the sizes into end offsets. For example, [2,3,2,3] becomes
            // [2,5,7,10], and each entry is also the start of the next block.
            for (j = 1; !(j > lastBlock); j++)
            {
                iwork[j] = iwork[j] + iwork[j - 1];
            }
            spm1 = lastBlock;
            // Tear the matrix at every block boundary by subtracting |e| from both adjacent
            // diagonal entries. This lets the blocks be solved independently and joined later with
            // a rank-one correction. row is the last row of the left block and nextRow is the first
            // row of the right one.
            for (i = 0; !(i >= spm1); i++)
            {
                nextRow = iwork[i];
                row = nextRow - 1;
                d[row] = Operations<A>.Subtract.Invoke(d[row], Operations<A>.Abs(e[row]));
                d[nextRow] = Operations<A>.Subtract.Invoke(d[nextRow], Operations<A>.Abs(e[row]));
            }
            indxq = (4 * n) + 3;
            if (!(icompq == 2))
            {
                // This is the smallest k with 2^k >= n. Rounding in the log or in the conversion
                // can leave k one short, so up to two increments correct it. For example, n=10
                // gives log2 3.32, so k=3; 2^3=8<10, so k becomes 4.
                temp = Operations<A>.Divide.Invoke(Operations<A>.Log(Operations<A>.FromInt32.Invoke(n)), Operations<A>.Log(Operations<A>.FromInt32.Invoke(2)));
                lgn = Operations<A>.ToInt32.Invoke(temp);
                if (!((int)Elementary.Pow(2D, lgn) >= n)) lgn++;
                if (!((int)Elementary.Pow(2D, lgn) >= n)) lgn++;
                // These are consecutive regions of the integer and real workspaces, used by the
                // merge routine. Their sizes grow with n*k, so iwork and work must be at least that
                // long.
                iprmpt = indxq + n;
                iperm = iprmpt + (n * lgn);
                iqptr = iperm + (n * lgn);
                igivpt = iqptr + n + 2;
                igivcl = igivpt + (n * lgn);
                igivnm = 0;
                iq = igivnm + (2 * n * lgn);
                iwrem = iq + (int)Elementary.Pow(n, 2) + 1;
                // Starting at -1 also sets the slot before the first subproblem, so each region
                // holds one more entry than there are subproblems.
                for (i = -1; !(i > lastBlock); i++)
                {
                    iwork[iprmpt + i + 1] = 1;
                    iwork[igivpt + i + 1] = 1;
                }
                // Stored eigenvector blocks start at offset 1 (1-based), and each later start adds
                // the previous block's size squared.
                iwork[iqptr] = 1;
            }
            curr = 0;
            // Index -1 stands for the first block, which starts at row 0 and has no preceding end
            // offset.
            for (i = -1; !(i >= spm1); i++)
            {
                if (!((i + 1) != 0)) { row = 0; blockSize = iwork[0]; }
                else { row = iwork[i]; blockSize = iwork[i + 1] - row; }
                if (icompq == 2)
                {
                    GenericLapackRoutines<A>.V('I', blockSize, d.From(row), e.From(row), q.From(row, row), work, out info);
                    // A failure is reported as a positive code, (start+1)*(n+1)+start+size, so the
                    // caller can recover which block failed.
                    if (info != 0) { info = ((row + 1) * (n + 1)) + row + blockSize; return; }
                }
                else
                {
                    GenericLapackRoutines<A>.V('I', blockSize, d.From(row), e.From(row), work.AsArray2DFrom(iq + iwork[iqptr + curr] - 1, blockSize), work, out info);
                    if (info != 0) { info = ((row + 1) * (n + 1)) + row + blockSize; return; }
                    // With icompq == 1, the block's local eigenvectors are applied to the matching
                    // columns of q, giving full eigenvector columns in qstore.
                    if (icompq == 1) CoreImplementations<A>.Blas.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.None, qsiz, blockSize, blockSize, Operations<A>.One,
                        q.From(0, row), work.AsArray2DFrom(iq + iwork[iqptr + curr] - 1, blockSize), Operations<A>.Zero, qstore.From(0, row));
                    iwork[iqptr + curr + 1] = iwork[iqptr + curr] + (int)Elementary.Pow(blockSize, 2);
                    curr++;
                }
                k = 1;
                // Within each block, the permutation entries restart at 1. The merge step reads
                // them as local indices.
                for (j = row; !(j >= iwork[i + 1]); j++)
                {
                    iwork[indxq + j] = k;
                    k = k + 1;
                }
            }
            curlvl = 1;
            // Each pass merges adjacent pairs of blocks, roughly halving their number until a
            // single block remains. curlvl is the current level, and curprb counts the merges within
            // it.
            while (!(lastBlock + 1 <= 1))
            {
                spm2 = lastBlock + -1;
                for (i = -1; !(i >= spm2); i = i + 2)
                {
                    if (!((i + 1) != 0))
                    {
                        row = 0;
                        blockSize = iwork[1];
                        msd2 = iwork[0];
                        curprb = 0;
                    }
                    else
                    {
                        row = iwork[i];
                        blockSize = iwork[i + 2] - row;
                        // The split point is taken as half of the combined size. The first pair,
                        // however, uses its exact left size, iwork[0].
                        msd2 = blockSize / 2;
                        curprb = curprb + 1;
                    }
                    // e at the split point is the coupling that was removed by tearing, and it
                    // is passed back as the rank-one weight.
                    if (icompq == 2) GenericLapackRoutines<A>.DLAED1(blockSize, d.From(row), q.From(row, row), iwork.From(indxq + row), e[row + msd2 - 1], msd2, work, iwork.From(lastBlock + 1), out info);
                    else GenericLapackRoutines<A>.O(icompq, blockSize, qsiz, tlvls, curlvl, curprb, d.From(row), qstore.From(0, row), iwork.From(indxq + row), e[row + msd2 - 1], msd2, work.From(iq), iwork.From(iqptr), iwork.From(iprmpt),
                        iwork.From(iperm), iwork.From(igivpt), iwork.AsArray2DFrom(igivcl, 2), work.AsArray2DFrom(igivnm, 2), work.From(iwrem), iwork.From(lastBlock + 1), out info);
                    if (info != 0) { info = ((row + 1) * (n + 1)) + row + blockSize; return; }
                    // The merged block ends where the right block ended. Its entry is compacted
                    // into slot (i+1)/2, so the next level sees a list half as long.
                    iwork[(i + 1) / 2] = iwork[i + 2];
                }
                lastBlock = ((lastBlock + 1) / 2) - 1;
                curlvl = curlvl + 1;
            }
            // The merged eigenvalues come in permuted order. Each branch gathers them through the
            // 1-based permutation into work and then copies them back to d.
            if (icompq == 1)
            {
                for (i = 0; !(i >= n); i++)
                {
                    j = iwork[indxq + i] - 1;
                    work[i] = d[j];
                    // The reordered eigenvector columns move from qstore back into q.
                    CoreImplementations<A>.Blas.Copy(qsiz, (ArraySlice<A>)qstore.Column(j), (ArraySlice<A>)q.Column(i));
                }
                CoreImplementations<A>.Blas.Copy(n, (ArraySlice<A>)work, (ArraySlice<A>)d);
            }
            else if (icompq == 2)
            {
                for (i = 0; !(i >= n); i++)
                {
                    j = iwork[indxq + i] - 1;
                    work[i] = d[j];
                    CoreImplementations<A>.Blas.Copy(n, (ArraySlice<A>)q.Column(j), (ArraySlice<A>)work.From(n * (i + 1)));
                }
                CoreImplementations<A>.Blas.Copy(n, (ArraySlice<A>)work, (ArraySlice<A>)d);
                // The reordered eigenvectors were staged in work starting after the first n
                // entries. They are copied back into q here.
                GenericLapackRoutines<A>.V(MatrixTriangle.Both, n, n, work.AsArray2DFrom(n, n), q);
            }
            else
            {
                for (i = 0; !(i >= n); i++)
                {
                    j = iwork[indxq + i] - 1;
                    work[i] = d[j];
                }
                CoreImplementations<A>.Blas.Copy(n, (ArraySlice<A>)work, (ArraySlice<A>)d);
            }
        }

        /// <summary>
        /// This routine reduces nb rows or columns of a symmetric matrix and accumulates in w
        /// the panel needed for the later rank-2k update. It does nothing when the order n &lt;=
        /// 0.
        /// </summary>
        public static void DLATRD(MatrixTriangle uplo, int n, int nb, Array2D<A> a, Array1D<A> e, Array1D<A> tau, Array2D<A> w)
        {
            int i, iw;
            A alpha = Operations<A>.Zero;
            int lda = a.LeadingDimension;
            int ldw = w.LeadingDimension;
            if (!(n > 0))
            {
                return;
            }
            if (uplo == MatrixTriangle.Upper)
            {
                // The upper case works on the last nb columns, from right to left. iw is the
                // matching column of w.
                for (i = n - 1; !(i < n - nb); i--)
                {
                    iw = i - n + nb;
                    // First, the column is updated with the reflectors already produced in this
                    // panel, before its own reflector is generated.
                    if (!(i + 1 >= n))
                    {
                        CoreImplementations<A>.Blas.MultiplyAndAddInPlace(TransposeOperation.None, i + 1, n - i - 1, Operations<A>.Negate.Invoke(Operations<A>.One), a.From(0, i + 1), w.RowFrom(i, iw + 1), Operations<A>.One, (ArraySlice<A>)a.Column(i));
                        CoreImplementations<A>.Blas.MultiplyAndAddInPlace(TransposeOperation.None, i + 1, n - i - 1, Operations<A>.Negate.Invoke(Operations<A>.One), w.From(0, iw + 1), a.RowFrom(i, i + 1), Operations<A>.One, (ArraySlice<A>)a.Column(i));
                    }
                    if (!(i + 1 <= 1))
                    {
                        // This generates the reflector that zeroes column i above row i-1. The
                        // scale factor goes into tau.
                        GenericLapackRoutines<A>.O(i, ref a.Values[a.GetIndex(i - 1, i)], (ArraySlice<A>)a.Column(i), out tau.Values[tau.GetIndex(i - 1)]);
                        // The off-diagonal value is saved in e before being replaced by 1, so
                        // the column can serve directly as the reflector vector.
                        e[i - 1] = a[i - 1, i];
                        a[i - 1, i] = Operations<A>.One;
                        CoreImplementations<A>.Blas.SymmetricMultiplyAndAddInPlace(MatrixTriangle.Upper, i, Operations<A>.One, a, (ArraySlice<A>)a.Column(i), Operations<A>.Zero, (ArraySlice<A>) w.Column(iw));
                        if (!(i + 1 >= n))
                        {
                            CoreImplementations<A>.Blas.MultiplyAndAddInPlace(TransposeOperation.Transpose, i, n - i - 1, Operations<A>.One, w.From(0, iw + 1), (ArraySlice<A>)a.Column(i), Operations<A>.Zero, (ArraySlice<A>)w.ColumnFrom(i + 1, iw));
                            CoreImplementations<A>.Blas.MultiplyAndAddInPlace(TransposeOperation.None, i, n - i - 1, Operations<A>.Negate.Invoke(Operations<A>.One), a.From(0, i + 1), (ArraySlice<A>)w.ColumnFrom(i + 1, iw), Operations<A>.One, (ArraySlice<A>)w.Column(iw));
                            CoreImplementations<A>.Blas.MultiplyAndAddInPlace(TransposeOperation.Transpose, i, n - i - 1, Operations<A>.One, a.From(0, i + 1), (ArraySlice<A>)a.Column(i), Operations<A>.Zero,
                                (ArraySlice<A>)w.ColumnFrom(i + 1, iw));
                            CoreImplementations<A>.Blas.MultiplyAndAddInPlace(TransposeOperation.None, i, n - i - 1, Operations<A>.Negate.Invoke(Operations<A>.One), w.From(0, iw + 1), (ArraySlice<A>)w.ColumnFrom(i + 1, iw), Operations<A>.One,
                                (ArraySlice<A>)w.Column(iw));
                        }
                        CoreImplementations<A>.Blas.MultiplyInPlace(i, tau[i - 1], (ArraySlice<A>)w.Column(iw));
                        // Here alpha = -0.5 * tau * (w·v). Adding alpha*v to w makes the later
                        // symmetric rank-2 update exact.
                        alpha = Operations<A>.Negate.Invoke(Operations<A>.Multiply.Invoke(Operations<A>.Multiply
                            .Invoke(Operations<A>.FromDouble.Invoke(0.5), tau[i - 1]), CoreImplementations<A>.Blas.DotProduct(i, (ArraySlice<A>)w.Column(iw), (ArraySlice<A>)a.Column(i))));
                        CoreImplementations<A>.Blas.MultiplyAndAddInPlace(i, alpha, (ArraySlice<A>)a.Column(i), (ArraySlice<A>)w.Column(iw));
                    }
                }
            }
            else
            {
                // The lower case moves left to right through the first nb columns.
                for (i = 0; !(i >= nb); i++)
                {
                    CoreImplementations<A>.Blas.MultiplyAndAddInPlace(TransposeOperation.None, n - i, i, Operations<A>.Negate.Invoke(Operations<A>.One), a.From(i, 0), w.Row(i), Operations<A>.One, (ArraySlice<A>)a.ColumnFrom(i, i));
                    CoreImplementations<A>.Blas.MultiplyAndAddInPlace(TransposeOperation.None, n - i, i, Operations<A>.Negate.Invoke(Operations<A>.One), w.From(i, 0), a.Row(i), Operations<A>.One, (ArraySlice<A>)a.ColumnFrom(i, i));
                    if (!(i + 1 >= n))
                    {
                        // The reflector zeroes rows from min(i+3,n)-1 downward. Near the last rows
                        // that slice is empty.
                        GenericLapackRoutines<A>.O(n - i - 1, ref a.Values[a.GetIndex(i + 1, i)], (ArraySlice<A>)a.ColumnFrom(Math.Min(i + 3, n) - 1, i), out tau.Values[tau.GetIndex(i)]);
                        e[i] = a[i + 1, i];
                        a[i + 1, i] = Operations<A>.One;
                        CoreImplementations<A>.Blas.SymmetricMultiplyAndAddInPlace(MatrixTriangle.Lower, n - i - 1, Operations<A>.One, a.From(i + 1, i + 1), (ArraySlice<A>)a.ColumnFrom(i + 1, i),
                            Operations<A>.Zero, (ArraySlice<A>)w.ColumnFrom(i + 1, i));
                        CoreImplementations<A>.Blas.MultiplyAndAddInPlace(TransposeOperation.Transpose, n - i - 1, i, Operations<A>.One, w.From(i + 1, 0), (ArraySlice<A>)a.ColumnFrom(i + 1, i), Operations<A>.Zero, (ArraySlice<A>)w.Column(i));
                        CoreImplementations<A>.Blas.MultiplyAndAddInPlace(TransposeOperation.None, n - i - 1, i, Operations<A>.Negate.Invoke(Operations<A>.One), a.From(i + 1, 0), (ArraySlice<A>)w.Column(i), Operations<A>.One, (ArraySlice<A>)w.ColumnFrom(i + 1, i));
                        CoreImplementations<A>.Blas.MultiplyAndAddInPlace(TransposeOperation.Transpose, n - i - 1, i, Operations<A>.One, a.From(i + 1, 0), (ArraySlice<A>)a.ColumnFrom(i + 1, i), Operations<A>.Zero,
                            (ArraySlice<A>)w.Column(i));
                        CoreImplementations<A>.Blas.MultiplyAndAddInPlace(TransposeOperation.None, n - i - 1, i, Operations<A>.Negate.Invoke(Operations<A>.One), w.From(i + 1, 0), (ArraySlice<A>)w.Column(i), Operations<A>.One,
                            (ArraySlice<A>)w.ColumnFrom(i + 1, i));
                        CoreImplementations<A>.Blas.MultiplyInPlace(n - i - 1, tau[i], (ArraySlice<A>)w.ColumnFrom(i + 1, i));
                        alpha = Operations<A>.Negate.Invoke(Operations<A>.Multiply.Invoke(Operations<A>.Multiply.Invoke(Operations<A>.FromDouble.Invoke(0.5), tau[i]),
                            CoreImplementations<A>.Blas.DotProduct(n - i - 1, (ArraySlice<A>)w.ColumnFrom(i + 1, i), (ArraySlice<A>)a.ColumnFrom(i + 1, i))));
                        CoreImplementations<A>.Blas.MultiplyAndAddInPlace(n - i - 1, alpha, (ArraySlice<A>)a.ColumnFrom(i + 1, i), (ArraySlice<A>)w.ColumnFrom(i + 1, i));
                    }
                }
            }
            return;
        }
    }
}
