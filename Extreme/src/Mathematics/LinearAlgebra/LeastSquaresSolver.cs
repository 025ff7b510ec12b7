using System;

namespace Extreme.Mathematics.LinearAlgebra
{
    /// <summary>
    /// Solves the least squares problem: the x that minimizes ‖Ax - b‖, by the QR decomposition
    /// of A (which needs at least as many rows as columns and full column rank).
    /// </summary>
    public sealed class LeastSquaresSolver
    {
        private readonly Matrix matrix;
        private readonly Vector rightHandSide;

        public LeastSquaresSolver(Matrix matrix, Vector rightHandSide)
        {
            if (ReferenceEquals(matrix, null))
                throw new ArgumentNullException("matrix");
            if (ReferenceEquals(rightHandSide, null))
                throw new ArgumentNullException("rightHandSide");
            if (matrix.RowCount != rightHandSide.Length)
                throw new DimensionMismatchException();
            this.matrix = matrix;
            this.rightHandSide = rightHandSide;
        }

        /// <summary>Returns the least squares solution.</summary>
        public Vector Solve()
        {
            return matrix.GetQRDecomposition().Solve(rightHandSide);
        }
    }
}
