using System;
using System.Runtime.Serialization;
using Extreme.Collections;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme.Mathematics.Generic.LinearAlgebra
{
    /// <summary>
    /// A matrix that stores all its elements in an array. In column-major order element (i, j)
    /// is Storage.Values[Storage.Offset + i + j * Storage.LeadingDimension]; in row-major order
    /// the storage holds the transpose, so rows and columns change places in that formula.
    /// </summary>
    [Serializable]
    public class DenseMatrix<T> : Matrix<T>, ISerializable
    {
        private Array2D<T> storage;
        private MatrixElementOrder elementOrder;

        /// <summary>
        /// A matrix of zeros in column-major order.
        /// </summary>
        public DenseMatrix(int rowCount, int columnCount)
            : this(rowCount, columnCount, MatrixElementOrder.ColumnMajor)
        {
        }

        /// <summary>
        /// A matrix of zeros with the elements in the given order.
        /// </summary>
        public DenseMatrix(int rowCount, int columnCount, MatrixElementOrder elementOrder)
            : base(rowCount, columnCount, ArrayAttributes.Default | ArrayAttributes.Full)
        {
            this.elementOrder = elementOrder;
            int rows = elementOrder == MatrixElementOrder.RowMajor ? columnCount : rowCount;
            int columns = elementOrder == MatrixElementOrder.RowMajor ? rowCount : columnCount;
            this.storage = new Array2D<T>(rows, columns);
        }

        /// <summary>
        /// A matrix that uses <paramref name="storage"/> for its elements: changes to the array
        /// are seen by the matrix and the other way round.
        /// </summary>
        public DenseMatrix(int rowCount, int columnCount, Array2D<T> storage, MatrixElementOrder elementOrder)
            : base(rowCount, columnCount, ArrayAttributes.Full)
        {
            if (storage.Values == null && rowCount * columnCount > 0)
                throw new ArgumentNullException("storage");
            int rows = elementOrder == MatrixElementOrder.RowMajor ? columnCount : rowCount;
            int columns = elementOrder == MatrixElementOrder.RowMajor ? rowCount : columnCount;
            if (rows * columns > 0)
            {
                if (storage.LeadingDimension < rows)
                    throw new ArgumentOutOfRangeException("storage");
                if (storage.Offset < 0 || storage.Offset + (rows - 1) + (columns - 1) * storage.LeadingDimension >= storage.Values.Length)
                    throw new ArgumentOutOfRangeException("storage");
            }
            this.storage = storage;
            this.elementOrder = elementOrder;
        }

        private DenseMatrix(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            var values = (T[])info.GetValue("values", typeof(T[]));
            if (values.Length < RowCount * ColumnCount)
                throw new SerializationException();
            this.storage = new Array2D<T>(values, 0, Math.Max(1, RowCount));
            this.elementOrder = MatrixElementOrder.ColumnMajor;
        }

        /// <summary>
        /// The identity matrix of the given size.
        /// </summary>
        public static DenseMatrix<T> GetIdentity(int dimension)
        {
            var result = new DenseMatrix<T>(dimension, dimension);
            for (int i = 0; i < dimension; i++)
                result.storage[i, i] = Operations<T>.One;
            return result;
        }

        /// <summary>
        /// The array that holds the elements; see the class remarks for the layout.
        /// </summary>
        public Array2D<T> Storage
        {
            get { return storage; }
        }

        public override MatrixElementOrder ElementOrder
        {
            get { return elementOrder; }
        }

        /// <summary>
        /// The position in Storage.Values of element (row, column).
        /// </summary>
        private int GetIndex(int row, int column)
        {
            return elementOrder == MatrixElementOrder.RowMajor
                ? storage.Offset + column + row * storage.LeadingDimension
                : storage.Offset + row + column * storage.LeadingDimension;
        }

        public override T GetValue(int row, int column)
        {
            return storage.Values[GetIndex(row, column)];
        }

        public override void SetValue(T value, int row, int column)
        {
            storage.Values[GetIndex(row, column)] = value;
        }

        public override bool IsElementWritable(int row, int column)
        {
            return !Attributes.IsReadOnly;
        }

        /// <summary>
        /// Makes the matrix the only user of its storage: the elements are copied to a new
        /// column-major array of exactly RowCount by ColumnCount elements.
        /// </summary>
        public override void CloneData()
        {
            CloneData(MatrixElementOrder.ColumnMajor);
        }

        /// <summary>
        /// Copies the elements to a new array of exactly RowCount by ColumnCount elements in the
        /// given order.
        /// </summary>
        public void CloneData(MatrixElementOrder order)
        {
            int rows = order == MatrixElementOrder.RowMajor ? ColumnCount : RowCount;
            int columns = order == MatrixElementOrder.RowMajor ? RowCount : ColumnCount;
            var copy = new Array2D<T>(rows, columns);
            for (int j = 0; j < ColumnCount; j++)
                for (int i = 0; i < RowCount; i++)
                {
                    if (order == MatrixElementOrder.RowMajor)
                        copy[j, i] = GetValue(i, j);
                    else
                        copy[i, j] = GetValue(i, j);
                }
            storage = copy;
            elementOrder = order;
            Attributes = Attributes | ArrayAttributes.Default;
        }

        /// <summary>
        /// The elements in one vector, column after column; it shares the storage when the
        /// columns lie one after the other in it.
        /// </summary>
        public override Vector<T> ReshapeAsVector()
        {
            if (elementOrder != MatrixElementOrder.ColumnMajor || storage.LeadingDimension != RowCount)
                return base.ReshapeAsVector();
            return Vector<T>.Create(RowCount * ColumnCount, storage.Values, storage.Offset, 1);
        }

        /// <summary>
        /// A view of a column, or part of it, that shares the storage.
        /// </summary>
        public override Vector<T> GetColumn(int column, int startRow, int endRow, int rowStride, Intent intent)
        {
            CheckColumnIndex(column);
            if (intent == Intent.Copy)
                return base.GetColumn(column, startRow, endRow, rowStride, intent);
            int step = elementOrder == MatrixElementOrder.RowMajor ? storage.LeadingDimension : 1;
            return Vector<T>.Create(1 + (endRow - startRow) / rowStride, storage.Values,
                GetIndex(startRow, column), step * rowStride);
        }

        /// <summary>
        /// A view of a row, or part of it, that shares the storage.
        /// </summary>
        public override Vector<T> GetRow(int row, int startColumn, int endColumn, int columnStride, Intent intent)
        {
            CheckRowIndex(row);
            if (intent == Intent.Copy)
                return base.GetRow(row, startColumn, endColumn, columnStride, intent);
            int step = elementOrder == MatrixElementOrder.RowMajor ? 1 : storage.LeadingDimension;
            return Vector<T>.Create(1 + (endColumn - startColumn) / columnStride, storage.Values,
                GetIndex(row, startColumn), step * columnStride);
        }

        /// <summary>
        /// The transpose, sharing the storage: a column-major matrix becomes a row-major one of
        /// the other shape, and the other way round.
        /// </summary>
        public override Matrix<T> Transpose()
        {
            var order = elementOrder == MatrixElementOrder.RowMajor ? MatrixElementOrder.ColumnMajor : MatrixElementOrder.RowMajor;
            return new DenseMatrix<T>(ColumnCount, RowCount, storage, order);
        }

        public override Matrix<T> MultiplyInPlace(T factor)
        {
            for (int j = 0; j < ColumnCount; j++)
                for (int i = 0; i < RowCount; i++)
                {
                    int k = GetIndex(i, j);
                    storage.Values[k] = Operations<T>.Multiply(factor, storage.Values[k]);
                }
            return this;
        }

        /// <summary>
        /// The elements in column-major order for a routine that works on them in place; a
        /// row-major matrix is first stored in column-major order. Hand the array back with
        /// <see cref="SetRawStorage"/>.
        /// </summary>
        internal Array2D<T> GetRawStorage()
        {
            if (elementOrder == MatrixElementOrder.RowMajor)
                CloneData();
            return storage;
        }

        /// <summary>
        /// Makes <paramref name="values"/> the column-major storage of the matrix.
        /// </summary>
        internal void SetRawStorage(Array2D<T> values)
        {
            storage = values;
            elementOrder = MatrixElementOrder.ColumnMajor;
        }

        #region Decompositions

        public override LUDecomposition<T> GetLUDecomposition(bool overwriteMatrix)
        {
            return DecompositionFactory<T>.Instance.CreateLU(this, overwriteMatrix);
        }

        /// <summary>
        /// The Cholesky decomposition of the lower triangle; the matrix must be symmetric.
        /// </summary>
        public override CholeskyDecomposition<T> GetCholeskyDecomposition(bool overwriteMatrix)
        {
            if (!IsSymmetrical)
                throw new InvalidOperationException();
            var raw = overwriteMatrix ? GetRawStorage() : ToDenseMatrix().storage;
            var symmetric = new SymmetricMatrix<T>(RowCount, raw.Values, MatrixTriangle.Lower, raw.Offset, raw.LeadingDimension, true);
            return DecompositionFactory<T>.Instance.CreateCholesky(symmetric, true);
        }

        public override IndefiniteDecomposition<T> GetSymmetricIndefiniteDecomposition(bool overwriteMatrix)
        {
            if (!IsSymmetrical)
                throw new InvalidOperationException();
            return DecompositionFactory<T>.Instance.CreateSymmetricIndefinite(this, overwriteMatrix);
        }

        public override IndefiniteDecomposition<T> GetHermitianIndefiniteDecomposition(bool overwriteMatrix)
        {
            if (!IsHermitian)
                throw new InvalidOperationException();
            return DecompositionFactory<T>.Instance.CreateHermitianIndefinite(this, overwriteMatrix);
        }

        public override QRDecomposition<T> GetQRDecomposition(bool overwriteMatrix)
        {
            return DecompositionFactory<T>.Instance.CreateQR(this, overwriteMatrix);
        }

        public override SingularValueDecomposition<T> GetSingularValueDecomposition(SingularValueDecompositionFactors requestedFactors, bool overwriteMatrix)
        {
            return DecompositionFactory<T>.Instance.CreateSingularValue(this, requestedFactors, overwriteMatrix);
        }

        public override EigenvalueDecomposition<T> GetEigenvalueDecomposition(bool overwriteMatrix)
        {
            return DecompositionFactory<T>.Instance.CreateEigenvalue(this, overwriteMatrix);
        }

        #endregion

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue("values", ToArray(MatrixElementOrder.ColumnMajor));
        }
    
        /// <summary>
        /// Adds <paramref name="factor"/> times the outer product x yᵀ to this matrix.
        /// </summary>
        public DenseMatrix<T> AddOuterProduct(T factor, Vector<T> x, Vector<T> y)
        {
            return AddOuterProduct(factor, x, y, false);
        }

        /// <summary>
        /// Adds <paramref name="factor"/> times the outer product x yᴴ (y conjugated) to this matrix.
        /// </summary>
        public DenseMatrix<T> AddConjugateOuterProduct(T factor, Vector<T> x, Vector<T> y)
        {
            return AddOuterProduct(factor, x, y, true);
        }

        private DenseMatrix<T> AddOuterProduct(T factor, Vector<T> x, Vector<T> y, bool conjugate)
        {
            if (ReferenceEquals(x, null))
                throw new ArgumentNullException("x");
            if (ReferenceEquals(y, null))
                throw new ArgumentNullException("y");
            if (x.Length != RowCount)
                throw new DimensionMismatchException(DimensionType.Length, "x", DimensionType.Row);
            if (y.Length != ColumnCount)
                throw new DimensionMismatchException(DimensionType.Length, "y", DimensionType.Column);
            for (int j = 0; j < ColumnCount; j++)
            {
                T yj = conjugate ? Operations<T>.Conjugate(y[j]) : y[j];
                T t = Operations<T>.Multiply(factor, yj);
                for (int i = 0; i < RowCount; i++)
                    SetValue(Operations<T>.Add(GetValue(i, j), Operations<T>.Multiply(x[i], t)), i, j);
            }
            return this;
        }
}
}
