using System;
using Extreme.Mathematics.Generic.LinearAlgebra;

namespace Extreme.Mathematics.LinearAlgebra
{
    /// <summary>
    /// A sparse matrix of real numbers in compressed column storage: the double face of
    /// <see cref="SparseCompressedColumnMatrix{T}"/>, which holds the elements.
    /// </summary>
    [Serializable]
    public sealed partial class SparseCompressedColumnMatrix : SparseMatrix
    {
        readonly SparseCompressedColumnMatrix<double> data;

        /// <summary>
        /// A matrix of zeros with room for <paramref name="nonzeroCount"/> entries.
        /// </summary>
        public SparseCompressedColumnMatrix(int rowCount, int columnCount, int nonzeroCount)
            : this(new SparseCompressedColumnMatrix<double>(rowCount, columnCount, nonzeroCount))
        {
        }

        internal SparseCompressedColumnMatrix(int rowCount, int columnCount, CompressedColumnPattern pattern,
            MatrixStructure structure, MatrixTriangle triangle, MatrixDiagonal diagonal)
            : this(new SparseCompressedColumnMatrix<double>(rowCount, columnCount, pattern, structure, triangle, diagonal))
        {
        }

        internal SparseCompressedColumnMatrix<double> Data
        {
            get { return data; }
        }

        internal CompressedColumnPattern SparsityPattern
        {
            get { return data.SparsityPattern; }
        }

        /// <summary>
        /// The fill-reducing symmetric ordering used by the Cholesky decomposition.
        /// </summary>
        internal Permutation DeterminePermutation()
        {
            return data.GetSymmetricOrdering();
        }

        internal SparseCompressedColumnMatrix(SparseCompressedColumnMatrix<double> data)
            : base(data.RowCount, data.ColumnCount, MatrixStructure.General, MatrixTriangle.Upper, MatrixDiagonal.NonUnitDiagonal)
        {
            this.data = data;
            nonzeroCount = data.NonzeroCount;
        }

        /// <summary>
        /// The nonzero elements with their rows and columns, column by column.
        /// </summary>
        public override double[] GetNonzeroComponents(out int[] rows, out int[] columns)
        {
            return data.GetNonzeroComponents(out rows, out columns);
        }

        protected override double SparseGetValue(int row, int column)
        {
            return data[row, column];
        }

        protected override void SparseSetValue(double value, int row, int column)
        {
            data[row, column] = value;
            nonzeroCount = data.NonzeroCount;
        }

        public override void InsertEntry(double value, int row, int column)
        {
            data.InsertEntry(value, row, column);
            nonzeroCount = data.NonzeroCount;
        }

        /// <summary>
        /// The transpose, in compressed column storage of its own.
        /// </summary>
        public override Matrix Transpose()
        {
            return new SparseCompressedColumnMatrix((SparseCompressedColumnMatrix<double>)data.Transpose());
        }

        /// <summary>
        /// Drops the unused room in the storage arrays.
        /// </summary>
        public void Compact()
        {
            data.Compact();
        }

        /// <summary>
        /// A sparse copy with storage of its own.
        /// </summary>
        public override Matrix Clone()
        {
            return new SparseCompressedColumnMatrix((SparseCompressedColumnMatrix<double>)data.Clone(CloningMethod.Exact));
        }

        /// <summary>
        /// The fill-reducing column ordering of the matrix.
        /// </summary>
        internal Permutation GetColumnOrdering()
        {
            return data.GetColumnOrdering();
        }

        /// <summary>
        /// The LU decomposition P A Q = L U; returns 0, or -1 - k when the pivot of step k is zero.
        /// </summary>
        internal int Decompose(double threshold, Permutation columnPermutation,
            out SparseCompressedColumnMatrix lower, out SparseCompressedColumnMatrix upper, out Permutation rowPermutation)
        {
            SparseCompressedColumnMatrix<double> l, u;
            int k = data.YF(threshold, columnPermutation, out l, out u, out rowPermutation);
            lower = new SparseCompressedColumnMatrix(l);
            upper = new SparseCompressedColumnMatrix(u);
            return k;
        }

        /// <summary>
        /// Solves the triangular system for a sparse right-hand side whose first
        /// <paramref name="count"/> positions are in <paramref name="indices"/>; returns the new count.
        /// </summary>
        internal int SolveSparse(int count, int[] indices, double[] values)
        {
            return data.SymbolicCholesky(count, indices, values);
        }
    }
}
