using System;
using System.Runtime.Serialization;
using Extreme.Collections;

namespace Extreme.Mathematics.LinearAlgebra.Complex
{
    /// <summary>
    /// A matrix of complex numbers that stores all its elements in an array, column after
    /// column: element (i, j) is Storage.Values[Storage.Offset + i + j * Storage.LeadingDimension].
    /// </summary>
    [Serializable]
    public class ComplexDenseMatrix : ComplexMatrix, IComplexStorage
    {
        private Array2D<DoubleComplex> storage;

        /// <summary>
        /// A matrix of zeros.
        /// </summary>
        public ComplexDenseMatrix(int rowCount, int columnCount)
            : base(rowCount, columnCount)
        {
            storage = new Array2D<DoubleComplex>(rowCount, columnCount);
        }

        /// <summary>
        /// A matrix of zeros; the elements are kept column after column whatever the order asked
        /// for.
        /// </summary>
        public ComplexDenseMatrix(int rowCount, int columnCount, MatrixElementOrder elementOrder)
            : this(rowCount, columnCount)
        {
        }

        /// <summary>
        /// A matrix whose elements are the array in the given order; a column-major array becomes
        /// the storage itself, a row-major one is copied.
        /// </summary>
        public ComplexDenseMatrix(int rowCount, int columnCount, DoubleComplex[] values, MatrixElementOrder elementOrder)
            : base(rowCount, columnCount)
        {
            if (values == null)
                throw new ArgumentNullException("values");
            if (values.Length < rowCount * columnCount)
                throw new DimensionMismatchException();
            if (elementOrder == MatrixElementOrder.ColumnMajor)
                storage = new Array2D<DoubleComplex>(values, 0, Math.Max(1, rowCount));
            else
            {
                storage = new Array2D<DoubleComplex>(rowCount, columnCount);
                for (int i = 0; i < rowCount; i++)
                    for (int j = 0; j < columnCount; j++)
                        storage[i, j] = values[i * columnCount + j];
            }
        }

        /// <summary>
        /// A matrix that uses <paramref name="storage"/>, column-major, for its elements.
        /// </summary>
        public ComplexDenseMatrix(int rowCount, int columnCount, Array2D<DoubleComplex> storage)
            : base(rowCount, columnCount)
        {
            if (storage.Values == null && rowCount * columnCount > 0)
                throw new ArgumentNullException("storage");
            this.storage = storage;
        }

        protected ComplexDenseMatrix(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            var values = (DoubleComplex[])info.GetValue("values", typeof(DoubleComplex[]));
            if (values.Length < rowCount * columnCount)
                throw new SerializationException();
            storage = new Array2D<DoubleComplex>(values, 0, Math.Max(1, rowCount));
        }

        /// <summary>
        /// The array that holds the elements, column after column.
        /// </summary>
        public Array2D<DoubleComplex> Storage
        {
            get { return storage; }
        }

        /// <summary>
        /// The storage as the decompositions (DenseComplexCholeskyDecomposition) read and write it.
        /// </summary>
        internal Array2D<DoubleComplex> Data
        {
            get { return storage; }
            set { storage = value; }
        }

        /// <summary>
        /// The identity matrix of the given dimension.
        /// </summary>
        public static ComplexDenseMatrix GetIdentity(int dimension)
        {
            var result = new ComplexDenseMatrix(dimension, dimension);
            for (int i = 0; i < dimension; i++)
                result.storage[i, i] = DoubleComplex.One;
            return result;
        }

        /// <summary>
        /// Replaces this matrix by the product <paramref name="matrix"/> * this.
        /// </summary>
        public void PreMultiply(ComplexMatrix matrix)
        {
            if (ReferenceEquals(matrix, null))
                throw new ArgumentNullException("matrix");
            if (matrix.RowCount != RowCount || matrix.ColumnCount != RowCount)
                throw new DimensionMismatchException(DimensionType.Column, "matrix", DimensionType.Row);
            matrix.Multiply(this).CopyTo(this);
        }

        public DoubleComplex[] StorageArray
        {
            get { return storage.Values; }
        }

        public int StorageOffset
        {
            get { return storage.Offset; }
        }

        /// <summary>
        /// The distance in the storage array between the starts of two columns.
        /// </summary>
        public int StorageIncrement
        {
            get { return storage.LeadingDimension; }
        }

        public override DoubleComplex GetValue(int row, int column)
        {
            return storage.Values[storage.Offset + row + column * storage.LeadingDimension];
        }

        public override void SetValue(DoubleComplex value, int row, int column)
        {
            storage.Values[storage.Offset + row + column * storage.LeadingDimension] = value;
        }

        /// <summary>
        /// Copies the elements to an array of its own, column after column with no gaps.
        /// </summary>
        public override void CloneData()
        {
            var copy = new Array2D<DoubleComplex>(rowCount, columnCount);
            for (int j = 0; j < columnCount; j++)
                for (int i = 0; i < rowCount; i++)
                    copy[i, j] = GetValue(i, j);
            storage = copy;
        }

        /// <summary>
        /// A view of a column, or part of it, that shares the storage.
        /// </summary>
        public override ComplexVector GetColumn(int column, int startRow, int endRow, int rowStride)
        {
            if (column < 0 || column >= columnCount)
                throw new ArgumentOutOfRangeException("column");
            var view = ComplexVector.Create(1 + (endRow - startRow) / rowStride, storage.Values,
                storage.Offset + startRow + column * storage.LeadingDimension, rowStride);
            return view;
        }

        /// <summary>
        /// A view of a row, or part of it, that shares the storage.
        /// </summary>
        public override ComplexVector GetRow(int row, int startColumn, int endColumn, int columnStride)
        {
            if (row < 0 || row >= rowCount)
                throw new ArgumentOutOfRangeException("row");
            var view = ComplexVector.Create(1 + (endColumn - startColumn) / columnStride, storage.Values,
                storage.Offset + row + startColumn * storage.LeadingDimension, columnStride * storage.LeadingDimension);
            return view;
        }

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue("values", ToArray(MatrixElementOrder.ColumnMajor));
        }
    }
}
