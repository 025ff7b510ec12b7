using System;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;
using Extreme.Mathematics.Generic.LinearAlgebra;

namespace Extreme
{
    /// <summary>
    /// The elimination tree of a symmetric matrix of order n from the pattern of its upper
    /// triangle: the parent of column j is the first row below j with a nonzero in column j of the
    /// Cholesky factor (-1 for a root).
    /// </summary>
    internal sealed class EliminationTree
    {
        private readonly int[] parent;

        public EliminationTree(int n, CompressedColumnPattern upper)
        {
            parent = new int[n];
            var ancestor = new int[n];
            for (int k = 0; k < n; k++)
            {
                parent[k] = -1;
                ancestor[k] = -1;
                for (int p = upper.PointerB[k]; p < upper.PointerE[k]; p++)
                {
                    // Walks from i up to the root of its subtree, compressing the path to k.
                    for (int i = upper.RowIndexes[p]; i != -1 && i < k; )
                    {
                        int next = ancestor[i];
                        ancestor[i] = k;
                        if (next == -1)
                        {
                            parent[i] = k;
                            break;
                        }
                        i = next;
                    }
                }
            }
        }

        public int[] Parent
        {
            get { return parent; }
        }

        /// <summary>
        /// The nonzero pattern of row k of the Cholesky factor (without the diagonal) from the
        /// entries <paramref name="rows"/>[start..end) of column k of the upper triangle, in
        /// topological order in stack[top..n); returns top.
        /// </summary>
        internal int Reach(int k, int[] rows, int start, int end, int[] stack, bool[] marked)
        {
            int n = parent.Length, top = n;
            marked[k] = true;
            for (int p = start; p < end; p++)
            {
                int i = rows[p], length = 0;
                if (i > k) continue;
                for (; !marked[i]; i = parent[i])
                {
                    stack[length++] = i;
                    marked[i] = true;
                }
                while (length > 0)
                    stack[--top] = stack[--length];
            }
            for (int p = top; p < n; p++)
                marked[stack[p]] = false;
            marked[k] = false;
            return top;
        }
    }

    /// <summary>A resizable array that the sparse Cholesky decomposition can keep as work space.</summary>
    internal sealed class WorkBuffer<T>
    {
    }

    internal sealed partial class SparseCholeskyDecomposition<A>
    {
        /// <summary>
        /// The number of nonzeros in each column of the Cholesky factor of the matrix of order
        /// <paramref name="n"/> whose lower triangle has the pattern <paramref name="lower"/>.
        /// </summary>
        internal static int[] FactorColumnCounts(int n, int m, CompressedColumnPattern lower, EliminationTree tree)
        {
            // Column k of the upper triangle is row k of the lower one.
            CompressedColumnPattern upper = lower.dpj(n, m);
            var counts = new int[n];
            var stack = new int[n];
            var marked = new bool[n];
            for (int k = 0; k < n; k++)
            {
                int top = tree.Reach(k, upper.RowIndexes, upper.PointerB[k], upper.PointerE[k], stack, marked);
                for (int p = top; p < n; p++)
                    counts[stack[p]]++;
                counts[k]++;
            }
            return counts;
        }

        /// <summary>
        /// The numeric step alone, into a factor laid out elsewhere with the same tree and ordering.
        /// </summary>
        internal bool TryNumeric(Permutation permutation, SparseCompressedColumnMatrix<A> factor, EliminationTree tree)
        {
            Permutation = permutation;
            aaq = factor;
            aar = tree;
            return dnu();
        }

        /// <summary>
        /// The numeric factor: P A Pᵀ = L Lᴴ computed row by row (up-looking) into the pattern that
        /// AnalyzeStructure laid out. Returns false when a pivot is not positive.
        /// </summary>
        private bool dnu()
        {
            var matrix = (SparseCompressedColumnMatrix<A>)BaseMatrix;
            int n = matrix.ColumnCount;
            Permutation inverse = Permutation.GetInverse();
            // The upper triangle of C = P A Pᵀ with its values, column by column.
            CompressedColumnData<A> a = matrix.GetStorage();
            bool lowerStored = matrix.MatrixTriangle != MatrixTriangle.Upper;
            var counts = new int[n];
            for (int c = 0; c < n; c++)
                for (int p = a.Pattern.PointerB[c]; p < a.Pattern.PointerE[c]; p++)
                {
                    int r = a.Pattern.RowIndexes[p];
                    if (lowerStored ? r < c : r > c) continue;
                    counts[Math.Max(inverse[r], inverse[c])]++;
                }
            CompressedColumnPattern cPattern = CompressedColumnPattern.FromColumnCounts(counts);
            var cValues = new A[cPattern.RowIndexes.Length];
            var next = (int[])cPattern.PointerB.Clone();
            for (int c = 0; c < n; c++)
                for (int p = a.Pattern.PointerB[c]; p < a.Pattern.PointerE[c]; p++)
                {
                    int r = a.Pattern.RowIndexes[p];
                    if (lowerStored ? r < c : r > c) continue;
                    int r2 = inverse[r], c2 = inverse[c];
                    A v = a.Values[p];
                    // A stored lower element (r, c) is the conjugate of the upper one (c, r).
                    if (lowerStored) { int t = r2; r2 = c2; c2 = t; v = Operations<A>.Conjugate(v); }
                    if (r2 > c2) { int t = r2; r2 = c2; c2 = t; v = Operations<A>.Conjugate(v); }
                    int q = next[c2]++;
                    cPattern.RowIndexes[q] = r2;
                    cValues[q] = v;
                }

            CompressedColumnData<A> l = aaq.GetStorage();
            int[] lp = l.Pattern.PointerB, li = l.Pattern.RowIndexes;
            A[] lx = l.Values;
            var fill = (int[])lp.Clone();
            var x = new A[n];
            for (int i = 0; i < n; i++) x[i] = Operations<A>.Zero;
            var stack = new int[n];
            var marked = new bool[n];
            for (int k = 0; k < n; k++)
            {
                int top = aar.Reach(k, cPattern.RowIndexes, cPattern.PointerB[k], cPattern.PointerE[k], stack, marked);
                for (int p = cPattern.PointerB[k]; p < cPattern.PointerE[k]; p++)
                    x[cPattern.RowIndexes[p]] = Operations<A>.Add(x[cPattern.RowIndexes[p]], cValues[p]);
                A d = x[k];
                x[k] = Operations<A>.Zero;
                for (; top < n; top++)
                {
                    int i = stack[top];
                    // The diagonal is the first element of column i.
                    A lki = Operations<A>.Divide(x[i], lx[lp[i]]);
                    x[i] = Operations<A>.Zero;
                    for (int p = lp[i] + 1; p < fill[i]; p++)
                        x[li[p]] = Operations<A>.Subtract(x[li[p]], Operations<A>.Multiply(lx[p], lki));
                    d = Operations<A>.Subtract(d, Operations<A>.Multiply(lki, Operations<A>.Conjugate(lki)));
                    int q = fill[i]++;
                    li[q] = k;
                    lx[q] = Operations<A>.Conjugate(lki);
                }
                bool positive = Operations<A>.IsReal
                    ? Operations<A>.GreaterThan(d, Operations<A>.Zero)
                    : !Operations<A>.IsZero(d);
                if (!positive)
                    return false;
                int qk = fill[k]++;
                li[qk] = k;
                lx[qk] = Operations<A>.Sqrt(d);
            }
            return true;
        }
    }
}
