using System;

namespace Extreme.Mathematics.LinearAlgebra.Complex
{
    /// <summary>
    /// Base of the complex matrices and their decompositions: an operator that maps vectors of
    /// complex numbers to vectors, and that can solve the systems it defines.
    /// </summary>
    [Serializable]
    public abstract class ComplexLinearOperator
    {
        public abstract int RowCount { get; }

        public abstract int ColumnCount { get; }

        /// <summary>The product of the operator and the vector.</summary>
        public abstract ComplexVector Multiply(ComplexVector vector);

        /// <summary>The product of the conjugate transpose of the operator and the vector.</summary>
        public abstract ComplexVector MultiplyTranspose(ComplexVector vector);

        public abstract ComplexMatrix Multiply(ComplexMatrix matrix);

        public abstract ComplexMatrix MultiplyTranspose(ComplexMatrix matrix);

        /// <summary>
        /// Solves the system with the given right-hand side; with <paramref name="overwrite"/>
        /// the right-hand side receives the solution.
        /// </summary>
        public abstract ComplexDenseVector Solve(ComplexDenseVector rightHandSide, bool overwrite);

        public abstract ComplexDenseVector SolveTranspose(ComplexDenseVector rightHandSide, bool overwrite);

        public abstract ComplexDenseMatrix Solve(ComplexDenseMatrix rightHandSide, bool overwrite);

        public abstract ComplexDenseMatrix SolveTranspose(ComplexDenseMatrix rightHandSide, bool overwrite);

        public ComplexDenseVector Solve(ComplexVector rightHandSide)
        {
            if (ReferenceEquals(rightHandSide, null))
                throw new ArgumentNullException("rightHandSide");
            return Solve(rightHandSide.ToDenseVector(), true);
        }

        public abstract DoubleComplex GetDeterminant();

        public abstract double EstimateConditionNumber();

        public ComplexMatrix GetInverse()
        {
            return GetInverse(false);
        }

        public abstract ComplexMatrix GetInverse(bool overwrite);

        public abstract bool IsSingular();

        /// <summary>
        /// The numerical rank; a negative tolerance asks for the default.
        /// </summary>
        public abstract int Rank(double tolerance);

        public int Rank()
        {
            return Rank(-1);
        }
    }
}
