using System;

namespace Extreme.Mathematics.LinearAlgebra
{
    /// <summary>
    /// Base of the real matrices and their decompositions: an operator that maps vectors of real
    /// numbers to vectors, and that can solve the systems it defines.
    /// </summary>
    [Serializable]
    public abstract class LinearOperator
    {
        public abstract int RowCount { get; }

        public abstract int ColumnCount { get; }

        /// <summary>The product of the operator and the vector.</summary>
        public abstract Vector Multiply(Vector vector);

        /// <summary>The product of the transpose of the operator and the vector.</summary>
        public abstract Vector MultiplyTranspose(Vector vector);

        public abstract Matrix Multiply(Matrix matrix);

        public abstract Matrix MultiplyTranspose(Matrix matrix);

        /// <summary>
        /// Solves the system with the given right-hand side; with <paramref name="overwrite"/>
        /// the right-hand side receives the solution.
        /// </summary>
        public abstract DenseVector Solve(DenseVector rightHandSide, bool overwrite);

        public abstract DenseVector SolveTranspose(DenseVector rightHandSide, bool overwrite);

        public abstract DenseMatrix Solve(DenseMatrix rightHandSide, bool overwrite);

        public abstract DenseMatrix SolveTranspose(DenseMatrix rightHandSide, bool overwrite);

        public DenseVector Solve(Vector rightHandSide)
        {
            if (ReferenceEquals(rightHandSide, null))
                throw new ArgumentNullException("rightHandSide");
            return Solve(rightHandSide.ToDenseVector(), true);
        }

        public DenseVector SolveTranspose(Vector rightHandSide)
        {
            if (ReferenceEquals(rightHandSide, null))
                throw new ArgumentNullException("rightHandSide");
            return SolveTranspose(rightHandSide.ToDenseVector(), true);
        }

        public DenseMatrix Solve(Matrix rightHandSide)
        {
            if (ReferenceEquals(rightHandSide, null))
                throw new ArgumentNullException("rightHandSide");
            return Solve(rightHandSide.ToDenseMatrix(), true);
        }

        public DenseMatrix SolveTranspose(Matrix rightHandSide)
        {
            if (ReferenceEquals(rightHandSide, null))
                throw new ArgumentNullException("rightHandSide");
            return SolveTranspose(rightHandSide.ToDenseMatrix(), true);
        }

        public abstract double GetDeterminant();

        public abstract double EstimateConditionNumber();

        public Matrix GetInverse()
        {
            return GetInverse(false);
        }

        public abstract Matrix GetInverse(bool overwrite);

        public abstract bool IsSingular();

        /// <summary>
        /// The numerical rank: the number of singular values greater than
        /// <paramref name="tolerance"/>; a negative tolerance asks for the default.
        /// </summary>
        public abstract int Rank(double tolerance);

        public int Rank()
        {
            return Rank(-1);
        }
    }
}
