using System;
using System.Runtime.Serialization;
using Extreme.Collections;

namespace Extreme.Mathematics.LinearAlgebra
{
    /// <summary>
    /// A matrix of real numbers that stores all its elements in an array. In column-major order
    /// element (i, j) is StorageArray[Storage.Offset + i + j * Storage.LeadingDimension]; in
    /// row-major order rows and columns change places in that formula.
    /// </summary>
    [Serializable]
    public partial class DenseMatrix : Matrix, IDoubleStorage
    {
        private Array2D<double> storage;

        /// <summary>
        /// The order of the elements in the storage.
        /// </summary>
        internal MatrixElementOrder elementOrder = MatrixElementOrder.ColumnMajor;

        /// <summary>
        /// A new identity matrix of the given dimension.
        /// </summary>
        public static DenseMatrix GetIdentity(int dimension)
        {
            DenseMatrix result = new DenseMatrix(dimension, dimension);
            for (int i = 0; i < dimension; i++)
                result[i, i] = 1.0;
            return result;
        }

        /// <summary>
        /// A matrix of zeros.
        /// </summary>
        public DenseMatrix(int rowCount, int columnCount)
            : base(rowCount, columnCount)
        {
            storage = new Array2D<double>(rowCount, columnCount);
        }

        /// <summary>
        /// A matrix of zeros with the elements stored in the given order.
        /// </summary>
        public DenseMatrix(int rowCount, int columnCount, MatrixElementOrder elementOrder)
            : base(rowCount, columnCount)
        {
            this.elementOrder = elementOrder;
            storage = elementOrder == MatrixElementOrder.RowMajor
                ? new Array2D<double>(columnCount, rowCount) : new Array2D<double>(rowCount, columnCount);
        }

        /// <summary>
        /// A matrix that uses <paramref name="storage"/>, column-major, for its elements.
        /// </summary>
        public DenseMatrix(int rowCount, int columnCount, Array2D<double> storage)
            : base(rowCount, columnCount)
        {
            if (storage.Values == null && rowCount * columnCount > 0)
                throw new ArgumentNullException("storage");
            if (rowCount * columnCount > 0 && (storage.LeadingDimension < rowCount
                || storage.Offset + rowCount - 1 + (columnCount - 1) * storage.LeadingDimension >= storage.Values.Length))
                throw new ArgumentOutOfRangeException("storage");
            this.storage = storage;
        }

        /// <summary>
        /// A matrix whose elements are the array in the given order; the array becomes the storage
        /// itself.
        /// </summary>
        public DenseMatrix(int rowCount, int columnCount, double[] values, MatrixElementOrder elementOrder)
            : base(rowCount, columnCount)
        {
            if (values == null)
                throw new ArgumentNullException("values");
            if (values.Length < rowCount * columnCount)
                throw new DimensionMismatchException();
            this.elementOrder = elementOrder;
            storage = new Array2D<double>(values, 0,
                Math.Max(1, elementOrder == MatrixElementOrder.RowMajor ? columnCount : rowCount));
        }

        protected DenseMatrix(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            var values = (double[])info.GetValue("values", typeof(double[]));
            if (values.Length < rowCount * columnCount)
                throw new SerializationException();
            storage = new Array2D<double>(values, 0, Math.Max(1, rowCount));
        }

        /// <summary>
        /// The array that holds the elements, column after column.
        /// </summary>
        public Array2D<double> Storage
        {
            get { return storage; }
        }

        public override MatrixElementOrder ElementOrder
        {
            get { return elementOrder; }
        }

        /// <summary>
        /// The storage, in column-major order, for a routine that works on it in place; hand it
        /// back with <see cref="SetColumnMajorStorage(Array2D{double})"/>.
        /// </summary>
        internal Array2D<double> GetColumnMajorStorage()
        {
            if (elementOrder == MatrixElementOrder.RowMajor)
                CloneData();
            return storage;
        }

        /// <summary>
        /// Makes <paramref name="values"/> the column-major storage of the matrix.
        /// </summary>
        internal void SetColumnMajorStorage(Array2D<double> values)
        {
            storage = values;
            elementOrder = MatrixElementOrder.ColumnMajor;
        }

        /// <summary>Replaces each element by the function's value of it, in place.</summary>
        public DenseMatrix MapInPlace(Func<double, double> function)
        {
            if (function == null)
                throw new ArgumentNullException("function");
            for (int j = 0; j < columnCount; j++)
                for (int i = 0; i < rowCount; i++)
                    this[i, j] = function(this[i, j]);
            return this;
        }

        /// <summary>Adds the outer product x xᵀ of the vector with itself to this square matrix, in place.</summary>
        public DenseMatrix AddOuterProduct(Vector vector)
        {
            if (ReferenceEquals(vector, null))
                throw new ArgumentNullException("vector");
            if (vector.Length != rowCount || vector.Length != columnCount)
                throw new DimensionMismatchException();
            for (int j = 0; j < columnCount; j++)
            {
                double xj = vector[j];
                for (int i = 0; i < rowCount; i++)
                    this[i, j] += vector[i] * xj;
            }
            return this;
        }

        /// <summary>
        /// The position in the storage array of element (row, column).
        /// </summary>
        private int GetIndex(int row, int column)
        {
            return elementOrder == MatrixElementOrder.RowMajor
                ? storage.Offset + column + row * storage.LeadingDimension
                : storage.Offset + row + column * storage.LeadingDimension;
        }

        public double[] StorageArray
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

        public override double GetValue(int row, int column)
        {
            return storage.Values[GetIndex(row, column)];
        }

        public override void SetValue(double value, int row, int column)
        {
            storage.Values[GetIndex(row, column)] = value;
        }

        /// <summary>
        /// Copies the elements to an array of its own, column after column with no gaps.
        /// </summary>
        public override void CloneData()
        {
            var copy = new Array2D<double>(rowCount, columnCount);
            for (int j = 0; j < columnCount; j++)
                for (int i = 0; i < rowCount; i++)
                    copy[i, j] = GetValue(i, j);
            storage = copy;
            elementOrder = MatrixElementOrder.ColumnMajor;
        }

        /// <summary>
        /// A view of a column, or part of it, that shares the storage unless the intent asks for a
        /// copy.
        /// </summary>
        public override Vector GetColumn(int column, int startRow, int endRow, int rowStride, Intent intent)
        {
            if (column < 0 || column >= columnCount)
                throw new ArgumentOutOfRangeException("column");
            int step = elementOrder == MatrixElementOrder.RowMajor ? storage.LeadingDimension : 1;
            var view = new DenseVector(1 + (endRow - startRow) / rowStride, storage.Values,
                GetIndex(startRow, column), step * rowStride);
            return intent == Intent.Copy ? view.ToDenseVector() : view;
        }

        /// <summary>
        /// A view of a row, or part of it, that shares the storage unless the intent asks for a
        /// copy.
        /// </summary>
        public override Vector GetRow(int row, int startColumn, int endColumn, int columnStride, Intent intent)
        {
            if (row < 0 || row >= rowCount)
                throw new ArgumentOutOfRangeException("row");
            int step = elementOrder == MatrixElementOrder.RowMajor ? 1 : storage.LeadingDimension;
            var view = new DenseVector(1 + (endColumn - startColumn) / columnStride, storage.Values,
                GetIndex(row, startColumn), step * columnStride);
            return intent == Intent.Copy ? view.ToDenseVector() : view;
        }

        public override bool CanReshape
        {
            get { return elementOrder == MatrixElementOrder.ColumnMajor && (storage.LeadingDimension == rowCount || columnCount <= 1); }
        }

        /// <summary>
        /// A matrix of the given shape that shares the storage when the columns have no gaps
        /// between them.
        /// </summary>
        public override Matrix Reshape(int rowCount, int columnCount)
        {
            if (rowCount * columnCount != this.rowCount * this.columnCount)
                throw new DimensionMismatchException();
            if (!CanReshape)
                return base.Reshape(rowCount, columnCount);
            return new DenseMatrix(rowCount, columnCount, new Array2D<double>(storage.Values, storage.Offset, Math.Max(1, rowCount)));
        }

        public override Vector ReshapeAsVector()
        {
            if (!CanReshape)
                return base.ReshapeAsVector();
            return new DenseVector(rowCount * columnCount, storage.Values, storage.Offset, 1);
        }

        public override LUDecomposition GetLUDecomposition(bool overwriteMatrix)
        {
            return new LUDecomposition(this, overwriteMatrix);
        }

        public override QRDecomposition GetQRDecomposition(bool overwriteMatrix)
        {
            return new QRDecomposition(this, overwriteMatrix);
        }

        /// <summary>
        /// The eigenvalue decomposition: that of a symmetric copy when the matrix is symmetric,
        /// otherwise the general one.
        /// </summary>
        public override EigenvalueDecomposition GetEigenvalueDecomposition(bool overwriteMatrix)
        {
            if (IsSymmetrical)
                return CreateSymmetric(rowCount, ToArray(MatrixElementOrder.ColumnMajor), MatrixTriangle.Lower).GetEigenvalueDecomposition(true);
            return new EigenvalueDecomposition(this, overwriteMatrix);
        }

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue("values", ToArray(MatrixElementOrder.ColumnMajor));
        }
    }
}
