/*
 * Performs a Cholesky-type decomposition of a compressed-column sparse matrix. TryDecompose
 * records the one-norm in O, takes a symmetric ordering from the matrix and analyzes the factor's
 * sparsity under that ordering. It then runs dnu and returns its result. The structure analysis
 * must come after the ordering step, because it permutes the pattern by the ordering's inverse.
 */
using System;
using Extreme.Statistics;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;
using Extreme.Mathematics.Generic.LinearAlgebra;

namespace Extreme
{
    internal sealed partial class SparseCholeskyDecomposition<A> : CholeskyDecomposition<A>
    {
        private A O;
        private SparseCompressedColumnMatrix<A> aaq;
        private EliminationTree aar;
        private WorkBuffer<int> aas;
        private bool[] aat;

        public SparseCholeskyDecomposition(SparseCompressedColumnMatrix<A> matrix, bool overwrite)
            : base(matrix, overwrite)
        {
            if (object.ReferenceEquals(matrix, null)) throw new ArgumentNullException("matrix");
        }

        public override bool TryDecompose()
        {
            if (Done) return true;
            var matrix = BaseMatrix as SparseCompressedColumnMatrix<A>;
            O = matrix.OneNorm();
            Permutation = matrix.GetSymmetricOrdering();
            AnalyzeStructure();
            bool res = dnu();
            Done = true;
            return res;
        }

        private void AnalyzeStructure()
        {
            var sparseCompressedColumnMatrix = BaseMatrix as SparseCompressedColumnMatrix<A>;
            int rc = BaseMatrix.ColumnCount;
            CompressedColumnPattern pattern = sparseCompressedColumnMatrix.SparsityPattern;
            // Patterns not stored as the upper triangle pass through dpj before permutation.
            if (sparseCompressedColumnMatrix.MatrixTriangle != MatrixTriangle.Upper)
                pattern = pattern.dpj(rc, rc);
            CompressedColumnPattern permuted = pattern.dpk(rc, Permutation.GetInverse());
            // The elimination tree is built from the permuted pattern and feeds the column-count
            // step.
            aar = new EliminationTree(rc, permuted);
            int[] array = FactorColumnCounts(rc, rc, 
                permuted.dpj(rc, rc), aar);
            // The factor is allocated as lower triangular from those counts, and the same object
            // is held by both aaq and LowerTriangularFactor.
            LowerTriangularFactor = aaq = new SparseCompressedColumnMatrix<A>(rc, rc,
                CompressedColumnPattern.FromColumnCounts(array), MatrixStructure.LowerTriangular, 
                MatrixTriangle.Lower, MatrixDiagonal.NonUnitDiagonal);
        }
    }
}
