using System;
using System.Collections.ObjectModel;
using Extreme.Collections;
using CI = Extreme.Mathematics.CoreImplementations;

namespace Extreme.Mathematics.LinearAlgebra.Complex
{
    /// <summary>
    /// The singular value decomposition A = U Σ V^H of a complex m-by-n matrix, as
    /// SingularValueDecomposition is that of a real one: U (m-by-m) and V (n-by-n) unitary, Σ the
    /// min(m, n) real singular values in descending order. Solve gives the minimum-norm least
    /// squares solution.
    /// </summary>
    public class ComplexSingularValueDecomposition : ComplexDecomposition
    {
        private readonly SingularValueDecompositionFactors requestedFactors;
        private ComplexDenseMatrix leftSingularVectors;
        private ComplexDenseMatrix rightSingularVectors;
        private DenseVector singularValues;
        private ReadOnlyCollection<ComplexMatrix> factors;

        protected internal ComplexSingularValueDecomposition(ComplexMatrix matrix, SingularValueDecompositionFactors requestedFactors, bool overwrite)
            : base(matrix, overwrite)
        {
            if (ReferenceEquals(matrix, null))
                throw new ArgumentNullException("matrix");
            this.requestedFactors = requestedFactors;
        }

        public ComplexMatrix LeftSingularVectors
        {
            get { Decompose(); return leftSingularVectors; }
        }

        public ComplexMatrix RightSingularVectors
        {
            get { Decompose(); return rightSingularVectors; }
        }

        public Vector SingularValues
        {
            get { Decompose(); return singularValues; }
        }

        /// <summary>LAPACK's zgesdd behind CoreImplementations on a dense column-major copy.</summary>
        public override void Decompose()
        {
            if (Done)
                return;
            int m = RowCount, n = ColumnCount, k = Math.Min(m, n);
            ComplexDenseMatrix factored = Overwrite ? BaseMatrix.AsDenseMatrix() : BaseMatrix.ToDenseMatrix();
            char jobz = requestedFactors == SingularValueDecompositionFactors.SingularValues ? 'N' : 'A';
            double[] s = new double[Math.Max(1, k)];
            ComplexDenseMatrix u = ComplexMatrix.Create(m, m);
            ComplexDenseMatrix vt = ComplexMatrix.Create(n, n);
            int info;
            CI.Decompositions.SingularValueDecompose(jobz, m, n, factored.Storage, new Array1D<double>(s), u.Storage, vt.Storage, out info);
            if (info > 0)
                throw new Algorithms.ConvergenceException();
            singularValues = Vector.Create(k, s, false);
            if (jobz != 'N')
            {
                leftSingularVectors = u;
                rightSingularVectors = vt.ConjugateTranspose().ToDenseMatrix();
            }
            if (k < n || k == 0 || s[k - 1] == 0.0)
                SetSingular();
            Done = true;
        }

        /// <summary>The number of singular values above the tolerance (a default of eps·max(m, n)·σ₁ when it is negative).</summary>
        public override int Rank(double tolerance)
        {
            Decompose();
            if (singularValues.Length == 0)
                return 0;
            if (tolerance < 0)
                tolerance = 2.220446049250313e-16 * Math.Max(RowCount, ColumnCount) * singularValues[0];
            int rank = 0;
            for (int i = 0; i < singularValues.Length; i++)
                if (singularValues[i] > tolerance)
                    rank++;
            return rank;
        }

        /// <summary>x = V Σ⁺ U^H b, over the singular values that count in the rank.</summary>
        public override ComplexDenseVector Solve(ComplexDenseVector rightHandSide, bool overwrite)
        {
            if (ReferenceEquals(rightHandSide, null))
                throw new ArgumentNullException("rightHandSide");
            if (RowCount != rightHandSide.Length)
                throw new DimensionMismatchException(DimensionType.Length, "rightHandSide", DimensionType.Row);
            Decompose();
            ComplexDenseVector x = ComplexVector.Create(ColumnCount);
            int rank = Rank();
            for (int i = 0; i < rank; i++)
                x.Add(leftSingularVectors.GetColumn(i).DotProduct(rightHandSide) / singularValues[i], rightSingularVectors.GetColumn(i));
            return x;
        }

        public override ComplexDenseMatrix Solve(ComplexDenseMatrix rightHandSide, bool overwrite)
        {
            if (ReferenceEquals(rightHandSide, null))
                throw new ArgumentNullException("rightHandSide");
            ComplexDenseMatrix x = ComplexMatrix.Create(ColumnCount, rightHandSide.ColumnCount);
            for (int j = 0; j < x.ColumnCount; j++)
            {
                ComplexDenseVector column = Solve(rightHandSide.GetColumn(j).ToDenseVector(), true);
                for (int i = 0; i < ColumnCount; i++)
                    x[i, j] = column[i];
            }
            return x;
        }

        /// <summary>x = U Σ⁺ V^H b, the solution of A^H x = b.</summary>
        public override ComplexDenseVector SolveTranspose(ComplexDenseVector rightHandSide, bool overwrite)
        {
            if (ReferenceEquals(rightHandSide, null))
                throw new ArgumentNullException("rightHandSide");
            if (ColumnCount != rightHandSide.Length)
                throw new DimensionMismatchException(DimensionType.Length, "rightHandSide", DimensionType.Column);
            Decompose();
            ComplexDenseVector x = ComplexVector.Create(RowCount);
            int rank = Rank();
            for (int i = 0; i < rank; i++)
                x.Add(rightSingularVectors.GetColumn(i).DotProduct(rightHandSide) / singularValues[i], leftSingularVectors.GetColumn(i));
            return x;
        }

        public override ComplexDenseMatrix SolveTranspose(ComplexDenseMatrix rightHandSide, bool overwrite)
        {
            if (ReferenceEquals(rightHandSide, null))
                throw new ArgumentNullException("rightHandSide");
            ComplexDenseMatrix x = ComplexMatrix.Create(RowCount, rightHandSide.ColumnCount);
            for (int j = 0; j < x.ColumnCount; j++)
            {
                ComplexDenseVector column = SolveTranspose(rightHandSide.GetColumn(j).ToDenseVector(), true);
                for (int i = 0; i < RowCount; i++)
                    x[i, j] = column[i];
            }
            return x;
        }

        /// <summary>The modulus of the determinant: the product of the singular values.</summary>
        public override DoubleComplex GetDeterminant()
        {
            if (RowCount != ColumnCount)
                throw new MatrixNotSquareException();
            Decompose();
            double product = 1.0;
            for (int i = 0; i < singularValues.Length; i++)
                product *= singularValues[i];
            return new DoubleComplex(product, 0.0);
        }

        /// <summary>σ₁ / σₙ, the 2-norm condition number.</summary>
        public override double EstimateConditionNumber()
        {
            Decompose();
            int k = singularValues.Length;
            return k == 0 ? 0.0 : singularValues[0] / singularValues[k - 1];
        }

        /// <summary>The pseudo-inverse V Σ⁺ U^H.</summary>
        public override ComplexMatrix GetInverse(bool overwrite)
        {
            return Solve(ComplexDenseMatrix.GetIdentity(RowCount), true);
        }

        public override ReadOnlyCollection<ComplexMatrix> Factors
        {
            get
            {
                Decompose();
                if (ReferenceEquals(factors, null))
                {
                    ComplexDenseMatrix sigma = ComplexMatrix.Create(RowCount, ColumnCount);
                    for (int i = 0; i < singularValues.Length; i++)
                        sigma[i, i] = new DoubleComplex(singularValues[i], 0.0);
                    factors = new ReadOnlyCollection<ComplexMatrix>(new ComplexMatrix[] { leftSingularVectors, sigma, rightSingularVectors.ConjugateTranspose() });
                }
                return factors;
            }
        }
    }
}
