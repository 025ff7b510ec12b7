/*
 * Sparse Cholesky factorization plus the elimination-tree helper it relies on. TryDecompose
 * records the one-norm, takes a permutation from the matrix, and runs a symbolic phase. That phase
 * permutes the sparsity pattern, builds the elimination tree and allocates the pattern of L.
 * TryNumeric then follows. Eliminator builds an elimination tree for a square pattern or for AᵀA
 * from a rectangular one. From its parent array it derives a cached post-ordering and, for each
 * node, the first post-order position within its subtree.
 */
using System;
using CompressedColumnSparsityPattern = Extreme.Mathematics.Generic.LinearAlgebra.CompressedColumnPattern;

namespace Extreme.Mathematics.LinearAlgebra {
    internal sealed partial class SparseCholeskyDecomposition : CholeskyDecomposition {
        /// <summary>
        /// Stored when decomposition starts, so Rank's default tolerance uses the norm taken before
        /// any numeric work.
        /// </summary>
        private double norm;
        private SparseCompressedColumnMatrix L;
        private Eliminator eliminator;
        private WorkBuffer<int> indexBuffer;
        private bool[] includeDiagonal;

        public SparseCholeskyDecomposition(SparseCompressedColumnMatrix matrix, bool overwrite)
            : base(matrix, overwrite) {
            if (matrix == null)
                throw new ArgumentNullException("matrix");
        }

        public override bool TryDecompose() {
            if (Done)
                return true;

            // The constructor only accepts this type, so the cast is expected to succeed.
            var A = BaseMatrix as SparseCompressedColumnMatrix;

            norm = A.OneNorm();

            // Permutation must be set before Symbolic, which permutes the pattern by its inverse.
            Permutation = A.DeterminePermutation();
            Symbolic();
            bool result = TryNumeric();

            Done = true;

            return result;
        }

        private void Symbolic() {
            var A = BaseMatrix as SparseCompressedColumnMatrix;
            int n = BaseMatrix.ColumnCount;

            CompressedColumnSparsityPattern original = A.SparsityPattern;
            if (A.TriangleMode != MatrixTriangle.Upper)
                original = original.dpj(n, n);

            // The elimination tree is built from this permuted pattern, so its node numbers refer
            // to permuted columns.
            var perm = original.dpk(n, Permutation.GetInverse());

            eliminator = new Eliminator(n, perm);

            // The array returned by SymbolicL is read as per-column counts when the pattern of L
            // is built.
            int[] newColumnPointers = SymbolicL(n, n, perm.dpj(n, n), eliminator);

            // L gets only its pattern here and is published as the lower factor before TryNumeric
            // runs.
            LowerTriangularFactor = L = new SparseCompressedColumnMatrix(
            n,
            n,
            CompressedColumnSparsityPattern.FromColumnCounts(newColumnPointers),
            MatrixStructure.LowerTriangular,
            MatrixTriangle.Lower,
            MatrixDiagonal.NonUnitDiagonal);
        }

        /// <summary>
        /// Same rule as the base version, but the default tolerance uses the norm recorded in
        /// TryDecompose instead of recomputing it from BaseMatrix.
        /// </summary>
        public override int Rank(double tolerance) {
            Decompose();

            if (tolerance < 0.0)
                tolerance = 2.2204460492503131e-16 * Math.Max(BaseMatrix.RowCount, BaseMatrix.ColumnCount) * norm;

            var d0 = LowerTriangularFactor.GetDiagonal(0);

            int rank = 0;
            for (int i = 0; i < d0.Length; i++) {
                if (Math.Abs(d0[i]) > tolerance)
                    rank++;
            }

            return rank;
        }
    }

    /// <summary>
    /// Holds an elimination tree as a parent array, where -1 marks a root and each parent index is
    /// larger than its child's.
    /// </summary>
    internal class Eliminator {
        private int[] parent;
        private Permutation postPerm;

        /// <summary>
        /// Column by column with path compression: for each entry above the diagonal in column k,
        /// walk from its row up the ancestor links, pointing each visited node at k, until reaching
        /// a node with no ancestor; that root gets parent k. Rows at or below k end the walk at
        /// once, so only the strictly upper part matters. Example: column 1 holding row 0, then
        /// column 2 holding row 0, gives parent = [1, 2, -1].
        /// </summary>
        public Eliminator(int n, CompressedColumnSparsityPattern pattern) {
            // Elimination tree of A
            var starts = pattern.PointerB;
            var ends = pattern.PointerE;
            var idx = pattern.RowIndexes;
            parent = new int[n];

            var ancestor = new int[n];

            for (int k = 0; k < n; k++) {
                parent[k] = -1;            // Node k has no parent yet
                ancestor[k] = -1;          // Nor does k have an ancestor

                var q = starts[k];
                var top = ends[k];

                while (q < top) {
                    int i = idx[q++];
                    // Traverses from i to k (path compression)
                    for (int j = i; j != -1 && j < k; ) {
                        int j0 = ancestor[j];
                        ancestor[j] = k;
                        if (j0 == -1)
                            // j is a root
                            parent[j] = k;
                        j = j0;
                    }
                }
            }
        }

        /// <summary>
        /// Builds the tree of AᵀA without forming it. prev[row] remembers the last column with an
        /// entry in that row. Each new column k with an entry in that row links from there, since
        /// the two columns share the row and are coupled in AᵀA.
        /// </summary>
        public Eliminator(int rowCount, int columnCount, int[] columnStarts, int[] columnEnds, int[] rowIndices) {
            // Elimination tree of A'A
            parent = new int[columnCount];

            var ancestor = new int[columnCount];
            var prev = new int[rowCount];

            for (int i = 0; i < prev.Length; i++)
                prev[i] = -1;

            for (int k = 0; k < columnCount; k++) {
                parent[k] = -1;
                ancestor[k] = -1;

                for (int q = columnStarts[k]; q < columnEnds[k]; q++) {
                    int row = rowIndices[q];
                    // Traverses from the last column of this row to k (path compression)
                    for (int i = prev[row]; i >= 0 && i < k; ) {
                        int i0 = ancestor[i];
                        ancestor[i] = k;
                        if (i0 < 0)
                            // i is a root
                            parent[i] = k;
                        i = i0;
                    }
                    prev[row] = k;
                }
            }
        }

        public int GetParent(int index) {
            return parent[index];
        }

        private Permutation ComputePostOrdering() {
            /* Ordered-tree post-ordering of columns */

            int n = parent.Length;
            var head = new int[n];
            var next = new int[n];

            var permutation = new int[n];

            for (int i = 0; i < n; i++)
                head[i] = -1;

            // Scanning from n-1 down pushes children onto the front of their parent's list, so
            // each list ends in ascending index order.
            for (int i = n - 1; i >= 0; i--) {
                bool isRoot = parent[i] < 0;
                if (!isRoot) {
                    next[i] = head[parent[i]];
                    head[parent[i]] = i;
                }
            }

            // Depth-first search from each root in index order, on an explicit stack that never
            // holds more than n entries. A node is emitted only once its child list is empty, so
            // every child precedes its parent. Example: parent = [1, 2, -1] gives the order 0, 1,
            // 2.
            var stack = new int[n];
            int k = 0;
            for (int j = 0; j < n; j++) {
                bool isRoot = parent[j] < 0;
                if (!isRoot)
                    continue;

                stack[0] = j;            /* start dfs on node j */

                var top = 0;

                while (top >= 0) {
                    int p = stack[top];         /* get p from top of stack */
                    int i = head[p];            /* get first child of p */
                    if (i < 0) {
                        top--;                   /* p has no unordered children left */
                        permutation[k++] = p;  /* node p is the kth postordered node */
                    } else {
                        head[p] = next[i];  /* remove i from children of p */
                        stack[++top] = i;   /* start dfs on child node i */
                    }
                }
            }

            return new Permutation(permutation);
        }

        /// <summary>
        /// Computed on the first call and reused afterwards.
        /// </summary>
        public Permutation GetPostOrdering() {
            if (postPerm == null)
                postPerm = ComputePostOrdering();
            return postPerm;
        }

        /// <summary>
        /// For each node, records the smallest post-order position among the nodes of its subtree.
        /// Each upward walk stops at the first node already set, so each node is written once.
        /// Example: parent = [1, 2, -1] gives first = [0, 0, 0].
        /// </summary>
        public int[] GetSkeleton() {
            var n = parent.Length;

            int[] first = new int[n];

            for (int i = 0; i < n; i++)
                first[i] = -1;

            var post = GetPostOrdering();
            for (int j = 0; j < n; j++) {
                int r = post[j];
                /* traverse from r to j */
                while (r >= 0 && first[r] < 0) {
                    first[r] = j;
                    r = parent[r];
                }
            }

            return first;
        }
    }
}
