using System;
using System.Collections.ObjectModel;

namespace Extreme.Mathematics.LinearAlgebra.Complex
{
    /// <summary>
    /// The eigenvalues and right eigenvectors of a complex matrix, A = V D inv(V). The derived
    /// classes compute them in Decompose; solving, the inverse and the determinant follow from them.
    /// </summary>
    public abstract class ComplexEigenvalueDecomposition : ComplexDecomposition
    {
        private ComplexVector eigenvalues;
        private ComplexMatrix eigenvectors;
        private ReadOnlyCollection<ComplexMatrix> factors;

        protected ComplexEigenvalueDecomposition(ComplexMatrix matrix, bool overwrite)
            : base(matrix, overwrite)
        {
        }

        public ComplexVector Eigenvalues
        {
            get { Decompose(); return eigenvalues; }
            protected set { eigenvalues = value; }
        }

        public ComplexMatrix Eigenvectors
        {
            get { Decompose(); return eigenvectors; }
            protected set { eigenvectors = value; }
        }

        public override ReadOnlyCollection<ComplexMatrix> Factors
        {
            get
            {
                Decompose();
                if (ReferenceEquals(factors, null))
                    factors = new ReadOnlyCollection<ComplexMatrix>(new ComplexMatrix[] {
                        Eigenvectors, ComplexMatrix.CreateDiagonal(Eigenvalues), Eigenvectors.GetInverse(false) });
                return factors;
            }
        }

        /// <summary>x = V inv(D) inv(V) b.</summary>
        public override ComplexDenseVector Solve(ComplexDenseVector rightHandSide, bool overwrite)
        {
            if (ReferenceEquals(rightHandSide, null))
                throw new ArgumentNullException("rightHandSide");
            if (RowCount != ColumnCount)
                throw new MatrixNotSquareException();
            if (RowCount != rightHandSide.Length)
                throw new DimensionMismatchException(DimensionType.Length, "rightHandSide", DimensionType.Row);
            Decompose();
            if (IsSingular())
                throw new MatrixSingularException();
            ComplexDenseVector y = Eigenvectors.Solve(rightHandSide, false);
            y.ElementwiseDivideInPlace(Eigenvalues);
            ComplexDenseVector result = overwrite ? rightHandSide : ComplexVector.Create(rightHandSide.Length);
            (Eigenvectors * y).CopyTo(result);
            return result;
        }

        public override ComplexDenseMatrix Solve(ComplexDenseMatrix rightHandSide, bool overwrite)
        {
            if (ReferenceEquals(rightHandSide, null))
                throw new ArgumentNullException("rightHandSide");
            if (RowCount != ColumnCount)
                throw new MatrixNotSquareException();
            if (RowCount != rightHandSide.RowCount)
                throw new DimensionMismatchException(DimensionType.Row, "rightHandSide", DimensionType.Row);
            Decompose();
            if (IsSingular())
                throw new MatrixSingularException();
            ComplexDenseMatrix y = Eigenvectors.Solve(rightHandSide, false);
            y.UnscaleRows(Eigenvalues);
            ComplexDenseMatrix result = overwrite ? rightHandSide : ComplexMatrix.Create(rightHandSide.RowCount, rightHandSide.ColumnCount);
            (Eigenvectors * y).CopyTo(result);
            return result;
        }

        /// <summary>Solves Aᵀx = b through the transpose of the base matrix.</summary>
        public override ComplexDenseVector SolveTranspose(ComplexDenseVector rightHandSide, bool overwrite)
        {
            return BaseMatrix.Transpose().Solve(rightHandSide, overwrite);
        }

        public override ComplexDenseMatrix SolveTranspose(ComplexDenseMatrix rightHandSide, bool overwrite)
        {
            return BaseMatrix.Transpose().Solve(rightHandSide, overwrite);
        }

        public override DoubleComplex GetDeterminant()
        {
            Decompose();
            return ComplexVector.Product(Eigenvalues);
        }

        /// <summary>inv(A) = V inv(D) inv(V).</summary>
        public override ComplexMatrix GetInverse(bool overwrite)
        {
            Decompose();
            if (IsSingular())
                throw new MatrixSingularException();
            ComplexDenseMatrix scaled = Eigenvectors.GetInverse(false).ToDenseMatrix();
            scaled.UnscaleRows(Eigenvalues);
            return Eigenvectors * scaled;
        }

        /// <summary>The ratio of the largest to the smallest eigenvalue magnitude.</summary>
        public override double EstimateConditionNumber()
        {
            Decompose();
            return Eigenvalues.AbsoluteMax() / Eigenvalues.AbsoluteMin();
        }

        public override int Rank(double tolerance)
        {
            Decompose();
            int rank = 0;
            for (int i = 0; i < Eigenvalues.Length; i++)
                if (DoubleComplex.Abs(Eigenvalues[i]) > tolerance)
                    rank++;
            return rank;
        }
    }
}
