using Extreme.Mathematics.Generic.LinearAlgebra;

namespace Extreme.Mathematics.LinearAlgebra {
    partial class SparseCholeskyDecomposition {
        private EliminationTree tree;

        /// <summary>
        /// The column counts of L, from the generic sparse Cholesky's elimination analysis.
        /// </summary>
        private int[] SymbolicL(int n, int m, CompressedColumnPattern lower, Eliminator eliminator) {
            tree = new EliminationTree(n, lower.dpj(n, m));
            return SparseCholeskyDecomposition<double>.FactorColumnCounts(n, m, lower, tree);
        }

        /// <summary>
        /// Fills L with the generic up-looking numeric step over the same double storage.
        /// </summary>
        private bool TryNumeric() {
            var A = (SparseCompressedColumnMatrix)BaseMatrix;
            return new SparseCholeskyDecomposition<double>(A.Data, false).TryNumeric(Permutation, L.Data, tree);
        }
    }
}
