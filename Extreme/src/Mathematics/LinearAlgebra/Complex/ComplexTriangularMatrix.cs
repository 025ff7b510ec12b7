using System;
using Extreme.Collections;

namespace Extreme.Mathematics.LinearAlgebra.Complex
{
    /// <summary>
    /// A complex upper or lower triangular matrix, possibly with a unit diagonal, viewed over a
    /// column-major array. Systems with it are solved by substitution.
    /// </summary>
    public sealed class ComplexTriangularMatrix : ComplexMatrix
    {
        private Array2D<DoubleComplex> data;
        private readonly MatrixTriangle triangleMode;
        private readonly MatrixDiagonal diagonalMode;

        internal ComplexTriangularMatrix(MatrixTriangle triangleMode, int rowCount, int columnCount, Array2D<DoubleComplex> data, MatrixDiagonal diagonalMode)
            : base(rowCount, columnCount)
        {
            this.triangleMode = triangleMode;
            this.diagonalMode = diagonalMode;
            this.data = data;
        }

        /// <summary>The lower triangle of <paramref name="matrix"/>, sharing its storage.</summary>
        public static ComplexTriangularMatrix ExtractLowerTriangle(ComplexDenseMatrix matrix)
        {
            if (ReferenceEquals(matrix, null))
                throw new ArgumentNullException("matrix");
            return new ComplexTriangularMatrix(MatrixTriangle.Lower, matrix.RowCount, matrix.ColumnCount, matrix.Storage, MatrixDiagonal.NonUnitDiagonal);
        }

        /// <summary>The upper triangle of <paramref name="matrix"/>, sharing its storage.</summary>
        public static ComplexTriangularMatrix ExtractUpperTriangle(ComplexDenseMatrix matrix)
        {
            if (ReferenceEquals(matrix, null))
                throw new ArgumentNullException("matrix");
            return new ComplexTriangularMatrix(MatrixTriangle.Upper, matrix.RowCount, matrix.ColumnCount, matrix.Storage, MatrixDiagonal.NonUnitDiagonal);
        }

        /// <summary>The lower triangle of the Hermitian <paramref name="matrix"/>, sharing its storage.</summary>
        public static ComplexTriangularMatrix ExtractLowerTriangle(ComplexHermitianMatrix matrix)
        {
            if (ReferenceEquals(matrix, null))
                throw new ArgumentNullException("matrix");
            return new ComplexTriangularMatrix(MatrixTriangle.Lower, matrix.RowCount, matrix.ColumnCount, matrix.Data, MatrixDiagonal.NonUnitDiagonal);
        }

        /// <summary>The upper triangle of the Hermitian <paramref name="matrix"/>, sharing its storage.</summary>
        public static ComplexTriangularMatrix ExtractUpperTriangle(ComplexHermitianMatrix matrix)
        {
            if (ReferenceEquals(matrix, null))
                throw new ArgumentNullException("matrix");
            return new ComplexTriangularMatrix(MatrixTriangle.Upper, matrix.RowCount, matrix.ColumnCount, matrix.Data, MatrixDiagonal.NonUnitDiagonal);
        }

        public MatrixTriangle TriangleMode
        {
            get { return triangleMode; }
        }

        internal Array2D<DoubleComplex> Data
        {
            get { return data; }
        }

        private bool InTriangle(int row, int column)
        {
            return triangleMode == MatrixTriangle.Upper ? row <= column : row >= column;
        }

        public override DoubleComplex GetValue(int row, int column)
        {
            if (row == column && diagonalMode == MatrixDiagonal.UnitDiagonal)
                return DoubleComplex.One;
            return InTriangle(row, column) ? data[row, column] : DoubleComplex.Zero;
        }

        public override void SetValue(DoubleComplex value, int row, int column)
        {
            if (!InTriangle(row, column) || (row == column && diagonalMode == MatrixDiagonal.UnitDiagonal))
                throw new ArgumentOutOfRangeException("row");
            data[row, column] = value;
        }

        /// <summary>The transpose, a triangular matrix of the other kind (a copy).</summary>
        public override ComplexMatrix Transpose()
        {
            var result = new Array2D<DoubleComplex>(ColumnCount, RowCount);
            for (int j = 0; j < ColumnCount; j++)
                for (int i = 0; i < RowCount; i++)
                    if (InTriangle(i, j))
                        result[j, i] = data[i, j];
            return new ComplexTriangularMatrix(triangleMode == MatrixTriangle.Upper ? MatrixTriangle.Lower : MatrixTriangle.Upper,
                ColumnCount, RowCount, result, diagonalMode);
        }

        /// <summary>Solves op(T) x = b by substitution, overwriting b.</summary>
        private void SolveInPlace(ComplexDenseMatrix b, bool transpose)
        {
            int n = RowCount;
            if (n != ColumnCount)
                throw new MatrixNotSquareException();
            bool upper = (triangleMode == MatrixTriangle.Upper) != transpose;
            for (int k = 0; k < b.ColumnCount; k++)
            {
                for (int step = 0; step < n; step++)
                {
                    int i = upper ? n - 1 - step : step;
                    DoubleComplex sum = b[i, k];
                    int first = upper ? i + 1 : 0, last = upper ? n - 1 : i - 1;
                    for (int j = first; j <= last; j++)
                        sum -= (transpose ? GetValue(j, i) : GetValue(i, j)) * b[j, k];
                    b[i, k] = sum / GetValue(i, i);
                }
            }
        }

        public override ComplexDenseMatrix Solve(ComplexDenseMatrix rightHandSide, bool overwrite)
        {
            if (ReferenceEquals(rightHandSide, null))
                throw new ArgumentNullException("rightHandSide");
            if (rightHandSide.RowCount != RowCount)
                throw new DimensionMismatchException(DimensionType.Row, "rightHandSide", DimensionType.Row);
            ComplexDenseMatrix result = overwrite ? rightHandSide : rightHandSide.ToDenseMatrix();
            SolveInPlace(result, false);
            return result;
        }

        public override ComplexDenseMatrix SolveTranspose(ComplexDenseMatrix rightHandSide, bool overwrite)
        {
            if (ReferenceEquals(rightHandSide, null))
                throw new ArgumentNullException("rightHandSide");
            if (rightHandSide.RowCount != ColumnCount)
                throw new DimensionMismatchException(DimensionType.Row, "rightHandSide", DimensionType.Column);
            ComplexDenseMatrix result = overwrite ? rightHandSide : rightHandSide.ToDenseMatrix();
            SolveInPlace(result, true);
            return result;
        }

        public override ComplexDenseVector Solve(ComplexDenseVector rightHandSide, bool overwrite)
        {
            return SolveVector(rightHandSide, overwrite, false);
        }

        public override ComplexDenseVector SolveTranspose(ComplexDenseVector rightHandSide, bool overwrite)
        {
            return SolveVector(rightHandSide, overwrite, true);
        }

        private ComplexDenseVector SolveVector(ComplexDenseVector rightHandSide, bool overwrite, bool transpose)
        {
            if (ReferenceEquals(rightHandSide, null))
                throw new ArgumentNullException("rightHandSide");
            if (rightHandSide.Length != RowCount)
                throw new DimensionMismatchException(DimensionType.Length, "rightHandSide", DimensionType.Row);
            ComplexDenseMatrix b = ComplexMatrix.Create(RowCount, 1);
            for (int i = 0; i < RowCount; i++)
                b[i, 0] = rightHandSide[i];
            SolveInPlace(b, transpose);
            ComplexDenseVector result = overwrite ? rightHandSide : ComplexVector.Create(RowCount);
            for (int i = 0; i < RowCount; i++)
                result[i] = b[i, 0];
            return result;
        }

        /// <summary>The product of the diagonal elements.</summary>
        public override DoubleComplex GetDeterminant()
        {
            if (RowCount != ColumnCount)
                throw new MatrixNotSquareException();
            DoubleComplex result = DoubleComplex.One;
            for (int i = 0; i < RowCount; i++)
                result *= GetValue(i, i);
            return result;
        }
    }
}
