using System;
using System.Collections.ObjectModel;
using Extreme.Collections;
using CI = Extreme.Mathematics.CoreImplementations;

namespace Extreme.Mathematics.LinearAlgebra
{
    /// <summary>
    /// The singular value decomposition A = U Σ Vᵀ of an m-by-n matrix: U (m-by-m) and V (n-by-n)
    /// orthogonal, Σ the min(m, n) singular values in descending order. Solve gives the
    /// minimum-norm least squares solution.
    /// </summary>
    public class SingularValueDecomposition : Decomposition
    {
        private readonly SingularValueDecompositionFactors requestedFactors;
        private DenseMatrix leftSingularVectors;
        private DenseMatrix rightSingularVectors;
        private DenseVector singularValues;
        private ReadOnlyCollection<Matrix> factors;

        protected internal SingularValueDecomposition(Matrix matrix, SingularValueDecompositionFactors requestedFactors, bool overwrite)
            : base(matrix, overwrite)
        {
            if (ReferenceEquals(matrix, null))
                throw new ArgumentNullException("matrix");
            this.requestedFactors = requestedFactors;
        }

        public Matrix LeftSingularVectors
        {
            get { Decompose(); return leftSingularVectors; }
        }

        public Matrix RightSingularVectors
        {
            get { Decompose(); return rightSingularVectors; }
        }

        public Vector SingularValues
        {
            get { Decompose(); return singularValues; }
        }

        /// <summary>LAPACK's dgesdd behind CoreImplementations on a dense column-major copy.</summary>
        public override void Decompose()
        {
            if (Done)
                return;
            int m = BaseMatrix.RowCount, n = BaseMatrix.ColumnCount, k = Math.Min(m, n);
            DenseMatrix factored = Overwrite ? BaseMatrix.AsDenseMatrix() : BaseMatrix.ToDenseMatrix();
            Array2D<double> a = factored.GetColumnMajorStorage();
            char jobz = requestedFactors == SingularValueDecompositionFactors.SingularValues ? 'N' : 'A';
            double[] s = new double[Math.Max(1, k)];
            DenseMatrix u = Matrix.Create(m, m);
            DenseMatrix vt = Matrix.Create(n, n);
            Array2D<double> uStorage = u.GetColumnMajorStorage(), vtStorage = vt.GetColumnMajorStorage();
            int info;
            CI.Decompositions.SingularValueDecompose(jobz, m, n, a, new Array1D<double>(s), uStorage, vtStorage, out info);
            if (info > 0)
                throw new Algorithms.ConvergenceException();
            u.SetColumnMajorStorage(uStorage);
            vt.SetColumnMajorStorage(vtStorage);
            singularValues = Vector.Create(k, s, false);
            if (jobz != 'N')
            {
                leftSingularVectors = u;
                rightSingularVectors = vt.Transpose().ToDenseMatrix();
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

        /// <summary>x = V Σ⁺ Uᵀ b, over the singular values that count in the rank.</summary>
        public override DenseVector Solve(DenseVector rightHandSide, bool overwrite)
        {
            if (ReferenceEquals(rightHandSide, null))
                throw new ArgumentNullException("rightHandSide");
            if (RowCount != rightHandSide.Length)
                throw new DimensionMismatchException(DimensionType.Length, "rightHandSide", DimensionType.Row);
            Decompose();
            DenseVector x = Vector.Create(ColumnCount);
            int rank = Rank();
            for (int i = 0; i < rank; i++)
                x.AddScaledInPlace(leftSingularVectors.GetColumn(i).DotProduct(rightHandSide) / singularValues[i], rightSingularVectors.GetColumn(i));
            return x;
        }

        public override DenseMatrix Solve(DenseMatrix rightHandSide, bool overwrite)
        {
            if (ReferenceEquals(rightHandSide, null))
                throw new ArgumentNullException("rightHandSide");
            DenseMatrix x = Matrix.Create(ColumnCount, rightHandSide.ColumnCount);
            for (int j = 0; j < x.ColumnCount; j++)
                Solve(rightHandSide.GetColumn(j).ToDenseVector(), true).CopyTo(x.GetColumn(j));
            return x;
        }

        /// <summary>x = U Σ⁺ Vᵀ b.</summary>
        public override DenseVector SolveTranspose(DenseVector rightHandSide, bool overwrite)
        {
            if (ReferenceEquals(rightHandSide, null))
                throw new ArgumentNullException("rightHandSide");
            if (ColumnCount != rightHandSide.Length)
                throw new DimensionMismatchException(DimensionType.Length, "rightHandSide", DimensionType.Column);
            Decompose();
            DenseVector x = Vector.Create(RowCount);
            int rank = Rank();
            for (int i = 0; i < rank; i++)
                x.AddScaledInPlace(rightSingularVectors.GetColumn(i).DotProduct(rightHandSide) / singularValues[i], leftSingularVectors.GetColumn(i));
            return x;
        }

        public override DenseMatrix SolveTranspose(DenseMatrix rightHandSide, bool overwrite)
        {
            if (ReferenceEquals(rightHandSide, null))
                throw new ArgumentNullException("rightHandSide");
            DenseMatrix x = Matrix.Create(RowCount, rightHandSide.ColumnCount);
            for (int j = 0; j < x.ColumnCount; j++)
                SolveTranspose(rightHandSide.GetColumn(j).ToDenseVector(), true).CopyTo(x.GetColumn(j));
            return x;
        }

        /// <summary>The absolute value of the determinant: the product of the singular values.</summary>
        public override double GetDeterminant()
        {
            if (RowCount != ColumnCount)
                throw new MatrixNotSquareException();
            Decompose();
            double product = 1.0;
            for (int i = 0; i < singularValues.Length; i++)
                product *= singularValues[i];
            return product;
        }

        /// <summary>σ₁ / σₙ, the 2-norm condition number.</summary>
        public override double EstimateConditionNumber()
        {
            Decompose();
            int k = singularValues.Length;
            return k == 0 ? 0.0 : singularValues[0] / singularValues[k - 1];
        }

        /// <summary>The pseudo-inverse V Σ⁺ Uᵀ.</summary>
        public override Matrix GetInverse(bool overwrite)
        {
            DenseMatrix identity = Matrix.Create(RowCount, RowCount);
            for (int i = 0; i < RowCount; i++)
                identity[i, i] = 1.0;
            return Solve(identity, true);
        }

        public override ReadOnlyCollection<Matrix> Factors
        {
            get
            {
                Decompose();
                if (ReferenceEquals(factors, null))
                {
                    DenseMatrix sigma = Matrix.Create(RowCount, ColumnCount);
                    for (int i = 0; i < singularValues.Length; i++)
                        sigma[i, i] = singularValues[i];
                    factors = new ReadOnlyCollection<Matrix>(new Matrix[] { leftSingularVectors, sigma, rightSingularVectors.Transpose() });
                }
                return factors;
            }
        }
    }
}
