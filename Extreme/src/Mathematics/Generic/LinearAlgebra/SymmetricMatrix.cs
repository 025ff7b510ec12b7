namespace Extreme.Mathematics.Generic.LinearAlgebra {
  using Extreme.Collections;
  using System;
  using System.Collections.Generic;
  using System.Diagnostics;
  using System.Runtime.Serialization;
  using System.Security.Permissions;
  
    /// <summary>
  /// Represents a dense symmetric matrix.
  /// </summary>
  [Serializable]
  [DebuggerDisplay("{RowCount}x{ColumnCount} {GetType().Name}")]
  [DebuggerTypeProxy(typeof(SymmetricMatrix<>.DebugView))]
  public sealed class SymmetricMatrix<T> : Matrix<T>, ISerializable {

    #region Fields

    private Array2D<T> storage;

    #endregion

    #region Constructors

    /// <summary>
    /// Initializes a new instance of <b>SymmetricMatrix</b> with the specified dimension.
    /// </summary>
    /// <remarks>
    /// <para>This constructor constructs a zero-filled matrix of the specified
    /// dimension.
    /// </para>
    /// </remarks>
    [Obsolete("Use the corresponding Matrix<T>.CreateSymmetric() method instead.")]
    public SymmetricMatrix(int dimension)
      : base(dimension, dimension, ArrayAttributes.Default | ArrayAttributes.Symmetric) {
      storage = new Array2D<T>(dimension, dimension);
    }

    [Obsolete("Use the corresponding Matrix<T>.CreateSymmetric() method instead.")]
    public SymmetricMatrix(int dimension, T[] values, MatrixTriangle triangleMode)
      : this(dimension, values, triangleMode, true) {
    }

    [Obsolete("Use the corresponding Matrix<T>.CreateSymmetric() method instead.")]
    public SymmetricMatrix(int dimension, T[] values, MatrixTriangle triangleMode, bool reuseComponentArray)
      : base(dimension, dimension, ArrayAttributes.Default | ArrayAttributes.Symmetric | ArrayAttributes.FromTriangle(triangleMode)) {
      storage = new Array2D<T>(values, 0, RowCount);
      if (!reuseComponentArray)
        CloneData();
    }

    internal SymmetricMatrix(int dimension, T[] values, MatrixTriangle triangleMode, int offset, int leadingDimension, bool reuseComponentArray)
      : base(dimension, dimension, ArrayAttributes.Default | ArrayAttributes.Symmetric | ArrayAttributes.FromTriangle(triangleMode)) {
      storage = new Array2D<T>(values, offset, leadingDimension);
      if (!reuseComponentArray)
        CloneData();
    }
    
    /// <summary>
    /// Initializes a new instance of the <b>SymmetricMatrix</b> class with serialized data.
    /// </summary>
    /// <param name="info">Serialization information.</param>
    /// <param name="context">Streaming context.</param>
    private SymmetricMatrix(SerializationInfo info, StreamingContext context)
      : base(info, context) {
      T[] values = (T[])info.GetValue("values", typeof(T[]));
      storage = new Array2D<T>(values, 0, RowCount);
    }

    #endregion

    #region Static methods

    /// <summary>
    /// Uses the full row count as the dimension, so the source must have at least as many columns
    /// as rows.
    /// </summary>
    public static SymmetricMatrix<T> Extract(DenseMatrix<T> matrix, MatrixTriangle triangleMode, bool reuseComponentArray) {
      return Extract(matrix, matrix.RowCount, 0, 0, triangleMode, reuseComponentArray);
    }

    /// <summary>
    /// Extracts a dimension x dimension symmetric view of a dense matrix starting at (startRow,
    /// startColumn). Start indexes must lie inside the matrix even when dimension is zero.
    /// </summary>
    public static SymmetricMatrix<T> Extract(DenseMatrix<T> matrix, int dimension, int startRow, int startColumn, MatrixTriangle triangleMode, bool reuseComponentArray) {
      if (ReferenceEquals(matrix, null))
        throw new ArgumentNullException("matrix");

      if (dimension < 0)
        throw new ArgumentOutOfRangeException("dimension");
      if (startRow < 0 || startRow >= matrix.RowCount)
        throw new ArgumentOutOfRangeException("startRow");
      if (startColumn < 0 || startColumn >= matrix.ColumnCount)
        throw new ArgumentOutOfRangeException("startColumn");

      if (startRow + dimension > matrix.RowCount)
        throw new ArgumentException(StringResources.GetString("dimensionMismatchNotEnoughRows"));
      if (startColumn + dimension > matrix.ColumnCount)
        throw new ArgumentException(StringResources.GetString("dimensionMismatchNotEnoughColumns"));

      // The result shares the source array; only the triangle named by triangleMode is read
      // afterwards, and writes through the result change the source until CloneData is called.
      SymmetricMatrix<T> result;
      // For column-major storage the first element of the block is at offset + startRow +
      // ld*startColumn; for row-major it is offset + startRow*ld + startColumn. Example: ld 10,
      // startRow 2, startColumn 3 gives 32 column-major and 23 row-major.
      if (matrix.ElementOrder == MatrixElementOrder.ColumnMajor)
        result = new SymmetricMatrix<T>(dimension, matrix.Storage.Values, triangleMode,
          matrix.Storage.Offset + startRow + matrix.Storage.LeadingDimension * startColumn,
          matrix.Storage.LeadingDimension,
          true);
      else {
        // A row-major block read with column-major indexing is its transpose, so the stored upper
        // triangle appears as the lower one and vice versa; flipping the mode keeps the same
        // elements in use without copying.
        triangleMode = (triangleMode == MatrixTriangle.Upper) ? MatrixTriangle.Lower : MatrixTriangle.Upper;
        result = new SymmetricMatrix<T>(dimension, matrix.Storage.Values, triangleMode,
          matrix.Storage.Offset + startRow * matrix.Storage.LeadingDimension + startColumn,
          matrix.Storage.LeadingDimension,
          true);
      }
      if (!reuseComponentArray)
        result.CloneData();
      return result;
    }

    /// <summary>
    /// Extracts a <see cref="SymmetricMatrix&lt;T&gt;"/> from a leading submatrix of another matrix.
    /// </summary>
    /// <param name="matrix">Matrix from which to extract the matrix.</param>
    /// <param name="dimension">Dimension of the matrix.</param>
    /// <param name="startRow">Start row of the submatrix.</param>
    /// <param name="startColumn">Start column of the submatrix.</param>
    /// <param name="triangleMode">The triangle to use.</param>
    public static SymmetricMatrix<T> Extract(Matrix<T> matrix, int dimension, int startRow, int startColumn, MatrixTriangle triangleMode) {
      if (ReferenceEquals(matrix, null))
        throw new ArgumentNullException("matrix");

      if (dimension < 0)
        throw new ArgumentOutOfRangeException("dimension");
      if (startRow < 0 || startRow >= matrix.RowCount)
        throw new ArgumentOutOfRangeException("startRow");
      if (startColumn < 0 || startColumn >= matrix.ColumnCount)
        throw new ArgumentOutOfRangeException("startColumn");
      
      if (startRow + dimension > matrix.RowCount)
        throw new ArgumentException(StringResources.GetString("dimensionMismatchNotEnoughRows"));
      if (startColumn + dimension > matrix.ColumnCount)
        throw new ArgumentException(StringResources.GetString("dimensionMismatchNotEnoughColumns"));

      // Builds a new matrix, so unlike the dense overload the result never shares storage with the
      // source.
      SymmetricMatrix<T> m = CreateSymmetric(dimension);
      // Upper mode reads row i of the block from the diagonal rightward; lower mode reads column i
      // from the diagonal downward. Either way the values land in column i from row i down, which
      // for a symmetric matrix is the same element set.
      if (triangleMode == MatrixTriangle.Upper) {
        for (int i = 0; i < dimension; i++) {
          matrix.GetRow(startRow + i, startColumn + i, startColumn + dimension - 1)
            .CopyTo(m.GetColumn(i, i, dimension - 1));
        }
      } else {
        for (int i = 0; i < dimension; i++) {
          matrix.GetColumn(startColumn + i, startRow + i, startRow + dimension - 1)
            .CopyTo(m.GetColumn(i, i, dimension - 1));
        }
      }
      return m;
    }

    /// <summary>
    /// Defaults to the left side, giving a matrix whose dimension is the column count of the
    /// argument.
    /// </summary>
    public static SymmetricMatrix<T> FromOuterProduct(Matrix<T> matrix) {
      return FromOuterProduct(matrix, MatrixOperationSide.Left);
    }

    /// <summary>
    /// Returns the result of multiplying a matrix by itself transposed.
    /// </summary>
    /// <param name="matrix">Matrix A used in the expression A*A'.</param>
    /// <param name="side">The side on which to multiply.</param>
    public static SymmetricMatrix<T> FromOuterProduct(Matrix<T> matrix, MatrixOperationSide side) {
      if (ReferenceEquals(matrix, null))
        throw new ArgumentNullException("matrix");
      // Left side yields a ColumnCount x ColumnCount result summed over rows; right side yields
      // RowCount x RowCount summed over columns. Example: a 5x3 matrix gives 3x3 on the left and
      // 5x5 on the right.
      int dimension = (side == MatrixOperationSide.Left) ? matrix.ColumnCount: matrix.RowCount;
      int count = (side == MatrixOperationSide.Left) ? matrix.RowCount : matrix.ColumnCount;

      SymmetricMatrix<T> s = CreateSymmetric(dimension);
      DenseMatrix<T> denseMatrix = matrix as DenseMatrix<T>;

      if (!ReferenceEquals(denseMatrix, null)) {
        // Row-major storage viewed as column-major is the transpose, so A'A on the stored array
        // equals AA' of the logical matrix; swapping the side compensates.
        if (denseMatrix.ElementOrder == MatrixElementOrder.RowMajor)
          side = (side == MatrixOperationSide.Left) ? MatrixOperationSide.Right : MatrixOperationSide.Left;
        
        if (side == MatrixOperationSide.Left)
          CoreImplementations<T>.LinearAlgebra.SymmetricRankUpdate(
            s.StorageTriangle, TransposeOperation.Transpose, dimension,
            count, Operations<T>.One, denseMatrix.Storage, Operations<T>.Zero, s.Storage);
        else
          CoreImplementations<T>.LinearAlgebra.SymmetricRankUpdate(
            s.StorageTriangle, TransposeOperation.None, dimension,
            count, Operations<T>.One, denseMatrix.Storage, Operations<T>.Zero, s.Storage);
      } else {
        // Non-dense path: each entry is computed as a dot product and only the upper part is
        // assigned; SetValue maps it onto whichever triangle is stored.
        int index = 0;
        if (side == MatrixOperationSide.Left) {
          foreach (Vector<T> columnVector in matrix.Columns) {
            s[index, index] = columnVector.NormSquared();

            // The bound is dimension, the number of entries per row of the result.
            for (int i = index + 1; i < dimension; i++)
              s[index, i] = columnVector.DotProduct(matrix.GetColumn(i));
            index++;
          }
        } else {
          foreach (Vector<T> rowVector in matrix.Rows) {
            s[index, index] = rowVector.NormSquared();

            for (int i = index + 1; i < dimension; i++)
              s[index, i] = rowVector.DotProduct(matrix.GetRow(i));
            index++;
          }
        }
      }
      return s;
    }

    /// <summary>
    /// Returns the result of multiplying a matrix by itself transposed.
    /// </summary>
    /// <param name="matrix">Matrix A used in the expression A*B*A'.</param>
    /// <param name="middleMatrix">Matrix B used in the expression A*B*A'.</param>
    /// <param name="side">The side on which to multiply.</param>
    public static SymmetricMatrix<T> FromOuterProduct(Matrix<T> matrix, Matrix<T> middleMatrix, MatrixOperationSide side) {
      if (ReferenceEquals(matrix, null))
        throw new ArgumentNullException("matrix");
      int dimension = (side == MatrixOperationSide.Left) ? matrix.ColumnCount : matrix.RowCount;
      int count = (side == MatrixOperationSide.Left) ? matrix.RowCount : matrix.ColumnCount;

      SymmetricMatrix<T> s = CreateSymmetric(dimension);
      DenseMatrix<T> denseMatrix = matrix as DenseMatrix<T>;

      if (!ReferenceEquals(denseMatrix, null) && ReferenceEquals(middleMatrix, null)) {
        // Same side swap as the two-argument overload, since row-major storage reads as the
        // transpose.
        if (denseMatrix.ElementOrder == MatrixElementOrder.RowMajor)
          side = (side == MatrixOperationSide.Left) ? MatrixOperationSide.Right : MatrixOperationSide.Left;

        if (side == MatrixOperationSide.Left)
          CoreImplementations<T>.LinearAlgebra.SymmetricRankUpdate(
            s.StorageTriangle, TransposeOperation.Transpose, dimension,
            count, Operations<T>.One, denseMatrix.Storage, Operations<T>.Zero, s.Storage);
        else
          CoreImplementations<T>.LinearAlgebra.SymmetricRankUpdate(
            s.StorageTriangle, TransposeOperation.None, dimension,
            count, Operations<T>.One, denseMatrix.Storage, Operations<T>.Zero, s.Storage);
      } else {
        // General path: tmp holds middleMatrix times a column or row, tmp2 holds the projection
        // back through the matrix or its transpose.
        int index = 0;
        Vector<T> tmp = Vector<T>.Create(count);
        Vector<T> tmp2 = Vector<T>.Create(dimension);

        if (side == MatrixOperationSide.Left) {
          foreach (Vector<T> columnVector in matrix.Columns) {
            LinearOperator<T>.MultiplyInto(middleMatrix, columnVector, tmp);
            LinearOperator<T>.MultiplyInto(matrix, TransposeOperation.Transpose, tmp, tmp2);
            for (int j = index; j < dimension; j++) {
              s[index, j] = tmp2[j];
            }
            index++;
          }
        } else {
          foreach (Vector<T> rowVector in matrix.Rows) {
            LinearOperator<T>.MultiplyInto(middleMatrix, rowVector, tmp);
            LinearOperator<T>.MultiplyInto(matrix, tmp, tmp2);
            for (int j = index; j < dimension; j++) {
              s[index, j] = tmp2[j];
            }
            index++;
          }
        }
      }
      return s;
    }

    #endregion

    #region Properties

    /// <summary>
    /// Storage is always addressed column-major, whatever layout a source matrix had.
    /// </summary>
    public override MatrixElementOrder ElementOrder {
      get { return MatrixElementOrder.ColumnMajor; }
    }

    /// <summary>
    /// Every element is writable because a write to either triangle is redirected to the stored
    /// one.
    /// </summary>
    public override bool IsElementWritable(int row, int column) {
      return true;
    }

    public override bool IsSymmetrical {
      get { return true; }
    }

    public override bool IsSparse {
      get { return false; }
    }
    #endregion


    #region Methods

    // Calculates the offset for accessing a particular element in the matrix.
    int GetOffset(int row, int column) {
      return storage.Offset + row + column * storage.LeadingDimension;
    }

    /// <summary>
    /// Only one triangle holds valid data, so reads from the other triangle are served by swapping
    /// row and column.
    /// </summary>
    public override T GetValue(int row, int column) {
      if (row <= column) {
        if (IsStoredInUpperTriangle)
          return storage[row, column];
        else
          return storage[column, row];
      } else {
        if (IsStoredInUpperTriangle)
          return storage[column, row];
        else
          return storage[row, column];
      }
    }

    /// <summary>
    /// Writing (i,j) also sets (j,i), since both map to one stored element.
    /// </summary>
    public override void SetValue(T value, int row, int column) {
      if (IsStoredInUpperTriangle) {
        if (row >= column)
          storage[column, row] = value;
        else
          storage[row, column] = value;
      } else {
        if (row >= column)
          storage[row, column] = value;
        else
          storage[column, row] = value;
      }
    }

    /// <summary>
    /// Swaps two rows and the corresponding columns of the matrix.
    /// </summary>
    /// <param name="index1">Index of the first row and column.</param>
    /// <param name="index2">Index of the second row and column.</param>
    public void SwapRowsAndColumns(int index1, int index2) {
      if (index1 < 0 || index1 >= RowCount)
        throw new ArgumentOutOfRangeException("index1");
      if (index2 < 0 || index2 >= RowCount)
        throw new ArgumentOutOfRangeException("index2");

      if (index1 == index2)
        return;

      // Ordering the pair lets the three swaps treat the parts above index1, between the two
      // indexes and past index2 separately.
      int t;
      if (index2 < index1) {
        t = index1;
        index1 = index2;
        index2 = t;
      }

      int offset1 = storage.GetIndex(index1, index1);
      int offset2 = storage.GetIndex(index2, index2);

      // swap diagonal
      T tmp = storage.Values[offset1];
      storage.Values[offset1] = storage.Values[offset2];
      storage.Values[offset2] = tmp;

      // Upper storage: swap the parts of the two columns above index1, then the band between the
      // indexes (row index1 against column index2, which are mirror images), then the parts of the
      // two rows past index2. Lower storage does the mirror-image steps on rows and columns.
      if (StorageTriangle == MatrixTriangle.Upper) {
        CoreImplementations<T>.LinearAlgebra.Swap(index1, storage.Column(index1),
          storage.Column(index2));
        // index2 - index1 - 1 elements lie strictly between the two indexes; zero when they are
        // adjacent.
        CoreImplementations<T>.LinearAlgebra.Swap(index2 - index1 - 1, storage.RowFrom(index1, index1 + 1),
          storage.ColumnFrom(index1 + 1, index2));
        CoreImplementations<T>.LinearAlgebra.Swap(
          ColumnCount - (index2 + 1), storage.RowFrom(index1, index2 + 1),
          storage.RowFrom(index2, index2 + 1));
      } else {
        CoreImplementations<T>.LinearAlgebra.Swap(index1, storage.Row(index1),
          storage.Row(index2));
        CoreImplementations<T>.LinearAlgebra.Swap(index2 - index1 - 1,
          storage.ColumnFrom(index1 + 1, index1), storage.RowFrom(index2, index1 + 1));
        CoreImplementations<T>.LinearAlgebra.Swap(ColumnCount - (index2 + 1), storage.ColumnFrom(index2 + 1, index1),
          storage.ColumnFrom(index2 + 1, index2));
      }
    }

    /// <summary>
    /// Returns a new matrix that represents a submatrix from the current
    /// matrix.
    /// </summary>
    /// <param name="startRow">Zero-based start index of the start row.
    /// </param>
    /// <param name="endRow">Zero-based start index of the end row.
    /// </param>
    /// <param name="rowStride">Forward stride of the rows.</param>
    /// <param name="startColumn">Zero-based start index of the start column.
    /// </param>
    /// <param name="endColumn">Zero-based start index of the end column.
    /// </param>
    /// <param name="columnStride">Forward stride of the columns.</param>
    /// <param name="transposeOperation">The operation applied to the submatrix.</param>
    /// <returns>
    /// The submatrix of the matrix represented by the current matrix.
    /// </returns>
    /// <exception cref="ArgumentOutOfRangeException"><paramref name="startRow" /> or <paramref name="endRow" /> is out of range.</exception>
    public override Matrix<T> GetSubmatrix(
      int startRow, int endRow, int rowStride,
      int startColumn, int endColumn, int columnStride, TransposeOperation transposeOperation) {

      // Only a contiguous block centred on the diagonal is itself symmetric; any other request is
      // handed to the general implementation.
      if (startRow != startColumn || endRow != endColumn || rowStride != 1 || columnStride != 1 || startRow > endRow)
        return base.GetSubmatrix(startRow, endRow, rowStride, startColumn, endColumn, columnStride, transposeOperation);

      if (startRow < 0 || startRow >= RowCount)
        throw new ArgumentOutOfRangeException("startRow");
      if (endRow < 0 || endRow >= RowCount)
        throw new ArgumentOutOfRangeException("endRow");

      // The diagonal element (startRow, startRow) is at offset + startRow*(1 + ld); the returned
      // view shares storage with this matrix.
      return new SymmetricMatrix<T>(1 + endRow - startRow, storage.Values, StorageTriangle, storage.Offset + startRow * (1 + storage.LeadingDimension),
        storage.LeadingDimension, true);
    }

    /// <summary>
    /// Returns a vector that represents a selected part of a row of the matrix.
    /// </summary>
    /// <param name="row">Row from which to obtain the vector.</param>
    /// <param name="startColumn">Zero-based column where the vector begins.
    /// </param>
    /// <param name="endColumn">Zero-based column where the vector ends.
    /// </param>
    /// <param name="columnStride">Interval between columns.</param>
    /// <param name="intent">The intent of an operation.</param>
    /// <returns>
    /// A <see cref="Vector&lt;T&gt;" /> representing the specified
    /// part of a row of the <see cref="Matrix&lt;T&gt;" />.
    /// </returns>
    /// <exception cref="ArgumentOutOfRangeException">The value of one of the parameters is out of range.</exception>
    public override Vector<T> GetRow(int row, int startColumn, int endColumn, int columnStride, Intent intent) {
      // The fast path needs stride 1 and a span that does not cross the diagonal, so the whole
      // range can be read from one triangle as a contiguous or strided slice; a range that crosses
      // the diagonal falls back to the general code.
      if (columnStride != 1 || ((row < startColumn ^ row < endColumn) && row != startColumn && row != endColumn))
        return base.GetRow(row, startColumn, endColumn, columnStride, intent);

      if (row < 0 || row >= RowCount)
        throw new ArgumentOutOfRangeException("row");
      if (startColumn < 0 || startColumn >= ColumnCount)
        throw new ArgumentOutOfRangeException("startColumn");
      if (endColumn < 0 || endColumn >= ColumnCount)
        throw new ArgumentOutOfRangeException("endColumn");

      int length = endColumn + 1 - startColumn;

      // Entries left of the diagonal are read from the stored triangle either along a storage
      // column (stride 1) or across columns (stride ld), depending on which triangle holds them.
      if (row > startColumn) {
        if (IsStoredInUpperTriangle)
          return new DenseVector<T>(length, storage.Values, storage.Offset + row * storage.LeadingDimension + startColumn, 1);
        else
          return new DenseVector<T>(length, storage.Values, storage.Offset + startColumn * storage.LeadingDimension + row, storage.LeadingDimension);
      } else {
        if (IsStoredInLowerTriangle)
          return new DenseVector<T>(length, storage.Values, storage.Offset + row * storage.LeadingDimension + startColumn, 1);
        else
          return new DenseVector<T>(length, storage.Values, storage.Offset + startColumn * storage.LeadingDimension + row, storage.LeadingDimension);
      }
    }


    /// <summary>
    /// Returns a vector that represents a selected part of a column of the matrix.
    /// </summary>
    /// <param name="column">Column from which to obtain the vector.</param>
    /// <param name="startRow">Zero-based row where the vector begins.</param>
    /// <param name="endRow">Zero-based row where the vector ends.</param>
    /// <param name="rowStride">Interval between rows.</param>
    /// <param name="intent">The intent of an operation.</param>
    /// <returns>
    /// A <see cref="Vector&lt;T&gt;" /> representing the specified
    /// part of a column of the <see cref="Matrix&lt;T&gt;" />.
    /// </returns>
    /// <exception cref="ArgumentOutOfRangeException">The value of one of the parameters is out of range.</exception>
    public override Vector<T> GetColumn(int column, int startRow, int endRow, int rowStride, Intent intent) {
      // Mirror of GetRow: the column slice must stay on one side of the diagonal to be served
      // directly from storage.
      if (rowStride != 1 || ((column < startRow ^ column < endRow) && column != startRow && column != endRow))
        return base.GetColumn(column, startRow, endRow, rowStride, intent);

      if (column < 0 || column >= ColumnCount)
        throw new ArgumentOutOfRangeException("column");
      if (startRow < 0 || startRow >= RowCount)
        throw new ArgumentOutOfRangeException("startRow");
      if (endRow < 0 || endRow >= RowCount)
        throw new ArgumentOutOfRangeException("endRow");

      int length = endRow + 1 - startRow;

      if (column > startRow) {
        if (IsStoredInUpperTriangle)
          return new DenseVector<T>(length, storage.Values, storage.Offset + column * storage.LeadingDimension + startRow, 1);
        else
          return new DenseVector<T>(length, storage.Values, storage.Offset + startRow * storage.LeadingDimension + column, storage.LeadingDimension);
      } else {
        if (IsStoredInLowerTriangle)
          return new DenseVector<T>(length, storage.Values, storage.Offset + column * storage.LeadingDimension + startRow, 1);
        else
          return new DenseVector<T>(length, storage.Values, storage.Offset + startRow * storage.LeadingDimension + column, storage.LeadingDimension);
      }
    }


    /// <summary>
    /// Returns a vector consisting of the elements of a diagonal.
    /// </summary>
    /// <param name="index">Position of the diagonal of interest.</param>
    /// <param name="intent">The intent of an operation.</param>
    /// <returns>
    /// A <see cref="Vector&lt;T&gt;" /> representing the elements of the
    /// diagonal of the <see cref="Matrix&lt;T&gt;" />.
    /// </returns>
    public override Vector<T> GetDiagonal(int index, Intent intent) {
      DenseVector<T> vector;
      // Valid diagonal indexes run from -(RowCount-1) to ColumnCount-1.
      if (index <= -RowCount)
        throw new ArgumentOutOfRangeException("index");
      if (index >= ColumnCount)
        throw new ArgumentOutOfRangeException("index");

      // A diagonal and its negative are equal here, so the index is folded onto the side that is
      // actually stored: positive for upper, negative for lower.
      index = Math.Abs(index);
      if(IsStoredInLowerTriangle)
        index = -index;

      // Diagonal k starts at offset + k*ld for k > 0 or offset - k for k <= 0 and steps by ld + 1.
      // Example: n 4, k 1 gives 3 elements.
      if (index > 0)
        vector = Vector<T>.Create(Math.Min(RowCount, ColumnCount - index), storage.Values, storage.Offset + index * storage.LeadingDimension, 1 + storage.LeadingDimension);
      else
        vector = Vector<T>.Create(Math.Min(RowCount + index, ColumnCount), storage.Values, storage.Offset - index, 1 + storage.LeadingDimension);

      // Without Copy the vector shares storage, so writes to it change the matrix.
      if (intent == Intent.Copy)
        vector = (DenseVector<T>)vector.Clone();
      return vector;
    }


    /// <summary>
    /// For a symmetric matrix f(A) = sum of f(lambda_i) v_i v_i', which is built by adding one
    /// rank-one term per eigenpair to a zero matrix.
    /// </summary>
    public SymmetricMatrix<T> ApplyMatrixFunction(Func<T, T> function) {
      if (ReferenceEquals(function, null))
        throw new ArgumentNullException("function");

      // use eigenvalue decomposition to compute function of a symmetric matrix
      EigenvalueDecomposition<T> svd = GetEigenvalueDecomposition();
      Matrix<T> eigenvectors = svd.Eigenvectors;
      Vector<T> eigenvalues = svd.Eigenvalues;

      var result = CreateSymmetric(RowCount);
      for (int i = 0; i < RowCount; i++)
        result.AddOuterProduct(function(eigenvalues[i]), eigenvectors.GetColumn(i));

      return result;
    }

    /// <summary>
    /// Replaces the matrix data in storage by a separate copy.
    /// </summary>
    /// <remarks>
    /// <note type="inheritinfo">Derived classes may override this method
    /// to avoid copying the data multiple times.</note>
    /// </remarks>
    public override void CloneData() {
      // Only the stored triangle is copied; the new storage is tight with leading dimension
      // RowCount, which drops any sharing with a source array.
      var newStorage = new Array2D<T>(RowCount, ColumnCount);
      CoreImplementations<T>.LinearAlgebra.Copy(StorageTriangle,
        RowCount, RowCount, storage, newStorage);
      storage = newStorage;
    }

    /// <summary>
    /// Returns a matrix that is the result of subtracting the specified vector outer products
    /// from the current symmetric matrix. The current matrix is modified.
    /// </summary>
    /// <param name="vector">The vector operand of the outer product.</param>
    /// <returns>
    /// A <see cref="Matrix&lt;T&gt;" /> object which is the result of the subtraction.
    /// </returns>
    public SymmetricMatrix<T> SubtractOuterProduct(Vector<T> vector) {
      return AddOuterProduct(Operations<T>.MinusOne, vector);
    }

    /// <summary>
    /// Adds the outer product of a vector to the current matrix.
    /// The current matrix is modified.
    /// </summary>
    /// <param name="vector">The vector operand of the outer product.</param>
    public SymmetricMatrix<T> AddOuterProduct(Vector<T> vector) {
      return AddOuterProduct(Operations<T>.One, vector);
    }

    /// <summary>
    /// Adds the outer product of a vector, multiplied by a factor, to
    /// the current matrix. The current matrix is modified.
    /// </summary>
    /// <param name="factor">The factor by which to multiply the result of the
    /// outer product operation.</param>
    /// <param name="vector">The vector operand for the outer product.</param>
    public SymmetricMatrix<T> AddOuterProduct(T factor, Vector<T> vector) {
      if (ReferenceEquals(vector, null))
        throw new ArgumentNullException("vector");
      if (vector.Length != RowCount)
        throw new DimensionMismatchException(DimensionType.Length, "vector",
          DimensionType.Row);

      // A zero factor leaves the matrix unchanged, so the update is skipped.
      if (Operations<T>.IsZero(factor))
        return this;

      var denseVector = vector as DenseVector<T>;
      if (!ReferenceEquals(denseVector, null)) {
        CoreImplementations<T>.LinearAlgebra.SymmetricRankUpdate(StorageTriangle, RowCount,
          factor, denseVector.Storage, storage);
      } else {
        // A band vector is nonzero only between startIndex and endIndex, so the update is applied
        // only to the sub-block starting at that diagonal position.
        var bandVector = vector as BandVector<T>;
        if (!ReferenceEquals(bandVector, null)) {
          CoreImplementations<T>.LinearAlgebra.SymmetricRankUpdate(StorageTriangle,
            bandVector.endIndex - bandVector.startIndex,
            factor, bandVector.Storage, storage.From(bandVector.startIndex, bandVector.startIndex));
        } else {
          // Generic path: for each i adds factor*v[i]*v[i..] to the stored part of column i
          // (lower) or row i (upper), then advances both slices one step along the diagonal.
          denseVector = vector.ToDenseVector();
          DenseVector<T> loweringVector;
          if (IsStoredInUpperTriangle) {
            loweringVector = Vector<T>.Create(RowCount, storage.Values, storage.Offset, storage.LeadingDimension);
            for (int i = 0; i < vector.Length; i++) {
              loweringVector.AddScaledInPlace(Operations<T>.Multiply(factor, vector[i]), denseVector);
              // Moving the slice to offset + 1 + stride steps to the next diagonal element, and
              // one entry fewer remains to update.
              loweringVector.Storage = new ArraySlice<T>(loweringVector.Storage.Values,
                loweringVector.Storage.Offset + 1 + loweringVector.Storage.Stride,
                loweringVector.Storage.Stride);
              loweringVector.Length--;
              denseVector.Storage = denseVector.Storage.Increment();
              denseVector.Length--;
            }
          } else {
            loweringVector = Vector<T>.Create(RowCount, storage.Values, storage.Offset, 1);
            for (int i = 0; i < vector.Length; i++) {
              loweringVector.AddScaledInPlace(Operations<T>.Multiply(factor, vector[i]), denseVector);
              loweringVector.Storage = new ArraySlice<T>(loweringVector.Storage.Values,
                loweringVector.Storage.Offset + 1 + storage.LeadingDimension,
                loweringVector.Storage.Stride);
              loweringVector.Length--;
              denseVector.Storage = denseVector.Storage.Increment();
              denseVector.Length--;
            }
          }
        }
      }
      return this;
    }
              

    /// <summary>
    /// Adds the outer product of a symmetric product to
    /// the current matrix. The current matrix is modified.
    /// </summary>
    /// <param name="factor">The factor by which to multiply the result of the
    /// outer product operation.</param>
    /// <param name="left">The left vector operand for the symmetric outer product.</param>
    /// <param name="right">The right vector operand for the symmetric outer product.</param>
    public SymmetricMatrix<T> AddSymmetricOuterProduct(T factor, Vector<T> left, Vector<T> right) {
      if (ReferenceEquals(left, null))
        throw new ArgumentNullException("left");
      if (ReferenceEquals(right, null))
        throw new ArgumentNullException("right");
      if (left.Length != RowCount)
        throw new DimensionMismatchException(DimensionType.Length, "left",
          DimensionType.Row);
      if (right.Length != RowCount)
        throw new DimensionMismatchException(DimensionType.Length, "right",
          DimensionType.Row);

      // Adds factor*(x*y' + y*x') to the stored triangle.
      if (Operations<T>.IsZero(factor))
        return this;

      var denseLeftVector = left as DenseVector<T>;
      if (ReferenceEquals(denseLeftVector, null))
        denseLeftVector = left.ToDenseVector();

      var denseRightVector = right as DenseVector<T>;
      if (ReferenceEquals(denseRightVector, null))
        denseRightVector = right.ToDenseVector();

      CoreImplementations<T>.LinearAlgebra.SymmetricRankUpdate(StorageTriangle,
        RowCount, factor, denseLeftVector.Storage, denseRightVector.Storage, storage);
      return this;
    }


    /// <summary>
    /// Adds the outer product of the product of two matrices to
    /// the current matrix. The current matrix is modified.
    /// </summary>
    /// <param name="factor">The factor by which to multiply the result of the
    /// outer product operation.</param>
    /// <param name="matrix1">The first matrix operand for the symmetric outer product.</param>
    /// <param name="matrix2">The second matrix operand for the symmetric outer product.</param>
    public SymmetricMatrix<T> AddSymmetricOuterProduct(T factor, Matrix<T> matrix1, Matrix<T> matrix2) {
      if (ReferenceEquals(matrix1, null))
        throw new ArgumentNullException("matrix1");
      if (ReferenceEquals(matrix2, null))
        throw new ArgumentNullException("matrix2");
      if (matrix1.ColumnCount != matrix2.ColumnCount)
        throw new DimensionMismatchException(DimensionType.Column, "matrix1", DimensionType.Column, "matrix2");
      if (matrix1.RowCount != RowCount)
        throw new DimensionMismatchException(DimensionType.Row, "matrix1", DimensionType.Row);
      if (matrix2.RowCount != RowCount)
        throw new DimensionMismatchException(DimensionType.Row, "matrix2", DimensionType.Row);

      if (Operations<T>.IsZero(factor))
        return this;

      var denseMatrix1 = matrix1 as DenseMatrix<T>;
      if (ReferenceEquals(denseMatrix1, null))
        denseMatrix1 = matrix1.ToDenseMatrix();

      var denseMatrix2 = matrix2 as DenseMatrix<T>;
      if (ReferenceEquals(denseMatrix2, null))
        denseMatrix2 = matrix2.ToDenseMatrix();

      // Both operands must share a layout for the routine; two row-major ones are handled by
      // transposing, and a mixed pair is converted to column-major.
      var transposeOperation = TransposeOperation.None;

      if (denseMatrix1.ElementOrder == MatrixElementOrder.RowMajor) {
        if (denseMatrix2.ElementOrder == MatrixElementOrder.RowMajor)
          transposeOperation = TransposeOperation.Transpose;
        else
          denseMatrix1 = denseMatrix1.ToDenseMatrix();
      } else {
        if (denseMatrix2.ElementOrder == MatrixElementOrder.RowMajor)
          denseMatrix2 = denseMatrix2.ToDenseMatrix();
      }

      CoreImplementations<T>.LinearAlgebra.SymmetricRankUpdate(StorageTriangle, transposeOperation,
        RowCount, matrix1.ColumnCount, factor, denseMatrix1.Storage, denseMatrix2.Storage, Operations<T>.One, storage);
      return this;
    }


    /// <summary>
    /// Returns a matrix that is the result of subtracting the specified matrix outer product
    /// from the current symmetric matrix. The current matrix is modified.
    /// </summary>
    /// <param name="matrix">The matrix operand of the outer product.</param>
    /// <returns>
    /// A <see cref="Matrix&lt;T&gt;" /> object which is the result of the subtraction.
    /// </returns>
    public SymmetricMatrix<T> SubtractOuterProduct(Matrix<T> matrix) {
      return AddOuterProduct(Operations<T>.MinusOne, matrix);
    }


    /// <summary>
    /// Adds the outer product of a matrix to the current matrix.
    /// The current matrix is modified.
    /// </summary>
    /// <param name="matrix">The matrix operand of the outer product.</param>
    /// <returns>
    /// The current matrix.
    /// </returns>
    public SymmetricMatrix<T> AddOuterProduct(Matrix<T> matrix) {
      return AddOuterProduct(Operations<T>.One, matrix);
    }

    /// <summary>
    /// Adds the outer product of a matrix, multiplied by a factor, to the current matrix.
    /// The current matrix is modified.
    /// </summary>
    /// <param name="factor">The factor by which to multiply the result of the
    /// outer product operation.</param>
    /// <param name="matrix">The matrix operand of the outer product.</param>
    /// <returns>
    /// The current matrix.
    /// </returns>
    public SymmetricMatrix<T> AddOuterProduct(T factor, Matrix<T> matrix) {
      if (ReferenceEquals(matrix, null))
        throw new ArgumentNullException("matrix");
      if (matrix.RowCount != RowCount)
        throw new DimensionMismatchException(DimensionType.Row, "matrix", DimensionType.Row);

      if (Operations<T>.IsZero(factor))
        return this;

      var denseMatrix = matrix as DenseMatrix<T>;
      if (ReferenceEquals(denseMatrix, null))
        denseMatrix = matrix.ToDenseMatrix();

      // A row-major operand is its stored transpose, so the transpose flag makes the routine still
      // form A*A'.
      var transposeOperation = (denseMatrix.ElementOrder == MatrixElementOrder.ColumnMajor) ?
        TransposeOperation.None : TransposeOperation.Transpose;

      CoreImplementations<T>.LinearAlgebra.SymmetricRankUpdate(StorageTriangle, transposeOperation,
        RowCount, denseMatrix.ColumnCount, factor, denseMatrix.Storage, Operations<T>.One, storage);

      return this;
    }

    /// <summary>
    /// Computes the quadratic form x'Ax. Example: A = [[2,0],[0,3]], x = (1,1) gives 5.
    /// </summary>
    public T MultiplySymmetric(Vector<T> vector) {
      if(vector.Length !=  RowCount)
        throw new DimensionMismatchException(DimensionType.Length, "vector",
          DimensionType.Row);

      DenseVector<T> productVector = Vector<T>.Create(vector.Length);
      LinearOperator<T>.MultiplyInto(this, vector, productVector);
      return productVector.DotProduct(vector);
    }

    /// <summary>
    /// Computes D*A*D with D = diag(factors) by scaling the stored part of each column and then
    /// each row, so diagonal entries are multiplied by factors[i] squared. Factors are indexed
    /// without checking their length.
    /// </summary>
    public SymmetricMatrix<T> ScaleRowsAndColumns(Vector<T> factors) {
      if (IsStoredInLowerTriangle) {
        for (int i = 0; i < ColumnCount; i++) {
          CoreImplementations<T>.LinearAlgebra.MultiplyInPlace(ColumnCount - i,
            factors[i], storage.ColumnFrom(i, i));
        }
        for (int i = 0; i < RowCount; i++)
          CoreImplementations<T>.LinearAlgebra.MultiplyInPlace(i + 1, factors[i],
            storage.Row(i));
      } else {
        for (int i = 0; i < ColumnCount; i++) {
          CoreImplementations<T>.LinearAlgebra.MultiplyInPlace(i + 1, factors[i],
            storage.Column(i));
        }
        for (int i = 0; i < RowCount; i++) {
          CoreImplementations<T>.LinearAlgebra.MultiplyInPlace(RowCount - i,
            factors[i], storage.RowFrom(i, i));
        }
      }
      return this;
    }

    /// <summary>
    /// Inverse of ScaleRowsAndColumns; a zero factor has no reciprocal.
    /// </summary>
    public SymmetricMatrix<T> UnscaleRowsAndColumns(Vector<T> factors) {
      if (IsStoredInLowerTriangle) {
        for (int i = 0; i < ColumnCount; i++) {
          CoreImplementations<T>.LinearAlgebra.MultiplyInPlace(ColumnCount - i,
            Operations<T>.Reciprocal(factors[i]), storage.ColumnFrom(i, i));
        }
        for (int i = 0; i < RowCount; i++) {
          CoreImplementations<T>.LinearAlgebra.MultiplyInPlace(i + 1, Operations<T>.Reciprocal(factors[i]),
            storage.Row(i));
        }
      } else {
        for (int i = 0; i < ColumnCount; i++) {
          CoreImplementations<T>.LinearAlgebra.MultiplyInPlace(i + 1, Operations<T>.Reciprocal(factors[i]),
            storage.Column(i));
        }
        for (int i = 0; i < RowCount; i++) {
          CoreImplementations<T>.LinearAlgebra.MultiplyInPlace(RowCount - i,
            Operations<T>.Reciprocal(factors[i]), storage.RowFrom(i, i));
        }
      }
      return this;
    }

    /// <summary>
    /// Multiplies the current matrix with a scalar factor. The current matrix
    /// is modified.
    /// </summary>
    /// <param name="factor">Factor by which to multiply the current matrix.</param>
    /// <returns>
    /// The current matrix.
    /// </returns>
    public override Matrix<T> MultiplyInPlace(T factor) {
      // A factor of one would leave every element unchanged, so the loop is skipped.
      if (Operations<T>.IsOne(factor))
        return this;
      if (IsStoredInLowerTriangle) {
        for (int i = 0; i < ColumnCount; i++) {
          CoreImplementations<T>.LinearAlgebra.MultiplyInPlace(ColumnCount - i,
            factor, storage.ColumnFrom(i, i));
        }
      } else {
        for (int i = 0; i < ColumnCount; i++) {
          CoreImplementations<T>.LinearAlgebra.MultiplyInPlace(i + 1, factor,
            storage.Column(i));
        }
      }
      return this;
    }

    /// <summary>
    /// Multiplies the current matrix element-wise with another matrix. 
    /// The current matrix is modified.
    /// </summary>
    /// <param name="matrix">The matrix by which to multiply the current matrix
    /// element-wise.</param>
    /// <returns>
    /// The current matrix.
    /// </returns>
    public override Matrix<T> ElementwiseMultiplyInPlace(Matrix<T> matrix) {
      if (ReferenceEquals(matrix, null))
        throw new ArgumentNullException("matrix");

      if (!matrix.IsSymmetrical)
        throw new ArgumentException("'matrix' must be a symmetrical matrix.");
      if (RowCount != matrix.RowCount)
        throw new DimensionMismatchException(DimensionType.Row, "matrix", DimensionType.Row);
      if (ColumnCount != matrix.ColumnCount)
        throw new DimensionMismatchException(DimensionType.Column, "matrix", DimensionType.Column);

      // Only j <= i is visited, since each stored element stands for both (i,j) and (j,i).
      for (int i = 0; i < RowCount; i++)
        for (int j = 0; j <= i; j++)
          SetValue(Operations<T>.Multiply(GetValue(i, j), matrix.GetValue(i, j)), i, j);
      return this;
    }
 
    /// <summary>
    /// Multiplies the current operator with the right operand and stores the result in the
    /// provided matrix.
    /// </summary>
    /// <param name="side">The side of the linear operator to perform the multiplication</param>
    /// <param name="leftOperation">The operation applied on the current instance.</param>
    /// <param name="matrix">The matrix to use as the other operand.</param>
    /// <param name="rightOperation">The operation applied on the other operand.</param>
    /// <param name="result">A matrix to which to assign the result.</param>
    /// <returns>
    /// The result of the multiplication assigned to <paramref name="result"/>
    /// (if not <b>null</b>), or a newly created matrix of the appropriate dimension otherwise.
    /// </returns>
    /// <exception cref="DimensionMismatchException">
    /// <para>The dimension of the operate is not compatible with the
    /// specified transposition.</para></exception>
    protected internal override Matrix<T> MultiplyCore(
      MatrixOperationSide side, TransposeOperation leftOperation, Matrix<T> matrix,
      TransposeOperation rightOperation, Matrix<T> result) {

      if (ReferenceEquals(matrix, null))
        throw new ArgumentNullException("matrix");

      // Triangular operands perform the product themselves with the roles of the two operands
      // swapped.
      if (matrix is TriangularMatrix<T>) {
        side = (side == MatrixOperationSide.Left) ? MatrixOperationSide.Right : MatrixOperationSide.Left;
        return matrix.MultiplyCore(side, rightOperation, this, leftOperation, result);
      }
          
      // A transposed right operand gives a row-major result, avoiding an explicit transpose.
      MatrixElementOrder resultOrder = ((rightOperation & TransposeOperation.Transpose) == 0) ?
        MatrixElementOrder.ColumnMajor : MatrixElementOrder.RowMajor;

      int leftRowCount, columnCount;
      if (side == MatrixOperationSide.Right) {
        leftRowCount = RowCount;
        if (rightOperation == TransposeOperation.None || rightOperation == TransposeOperation.Conjugate) {
          if (ColumnCount != matrix.RowCount)
            throw new DimensionMismatchException(DimensionType.Row, "matrix", DimensionType.Column);
          columnCount = matrix.ColumnCount;
        }
        else {
          if (ColumnCount != matrix.ColumnCount)
            throw new DimensionMismatchException(DimensionType.Column, "matrix", DimensionType.Column);
          columnCount = matrix.RowCount;
        }
      }
      else {
        columnCount = RowCount;
        if (rightOperation == TransposeOperation.None || rightOperation == TransposeOperation.Conjugate) {
          if (matrix.ColumnCount != RowCount)
            throw new DimensionMismatchException(DimensionType.Column, "matrix", DimensionType.Row);
          leftRowCount = matrix.RowCount;
        }
        else {
          if (matrix.RowCount != RowCount)
            throw new DimensionMismatchException(DimensionType.Row, "matrix", DimensionType.Row);
          leftRowCount = matrix.ColumnCount;
        }
      }

      var denseMatrix = matrix as DenseMatrix<T>;
      if (!ReferenceEquals(denseMatrix, null)) {
        // Row-major storage read as column-major is the transpose, so the transpose flag and the
        // result order are both flipped instead of copying the data.
        if (denseMatrix.ElementOrder == MatrixElementOrder.RowMajor) {
          switch (rightOperation) {
            case TransposeOperation.None:
            case TransposeOperation.Conjugate:
              rightOperation = TransposeOperation.Transpose;
              break;
            default:
              rightOperation = TransposeOperation.None;
              break;
          }
          resultOrder = (resultOrder == MatrixElementOrder.ColumnMajor) ? MatrixElementOrder.RowMajor :
            MatrixElementOrder.ColumnMajor;
        }
      }
      else {
        if (rightOperation == TransposeOperation.None || rightOperation == TransposeOperation.Conjugate)
          denseMatrix = matrix.ToDenseMatrix();
        else {
          denseMatrix = matrix.Transpose().ToDenseMatrix();
          rightOperation = TransposeOperation.None;
        }
      }
      
      var denseResult = result as DenseMatrix<T>;
      if (ReferenceEquals(denseResult, null))
        denseResult = new DenseMatrix<T>(leftRowCount, columnCount, resultOrder);
      else if (denseResult.ElementOrder != resultOrder)
        denseResult.CloneData(resultOrder);

      // The routine follows the storage layout, so the side is flipped for column-major operands
      // and the row and column counts are exchanged otherwise.
      if(denseMatrix.ElementOrder == MatrixElementOrder.ColumnMajor) {
        side = (side == MatrixOperationSide.Left) ? MatrixOperationSide.Right : MatrixOperationSide.Left;
        CoreImplementations<T>.LinearAlgebra.SymmetricMultiplyAndAddInPlace(side,
          StorageTriangle, leftRowCount, columnCount, Operations<T>.One, storage,
          denseMatrix.Storage, Operations<T>.Zero, denseResult.Storage);
      } else
        CoreImplementations<T>.LinearAlgebra.SymmetricMultiplyAndAddInPlace(side,
          StorageTriangle, columnCount, leftRowCount, Operations<T>.One, storage,
          denseMatrix.Storage, Operations<T>.Zero, denseResult.Storage);

      // Copies into the caller's matrix when given; otherwise the new dense result is returned.
      return denseResult.CopyTo(result);
    }
    #endregion

    #region Methods: Left Multiplication App
    
    protected override Vector<T> MultiplyAsLeftCore(TransposeOperation transpose, Vector<T> right, Vector<T> result) {
      ThrowHelper.CheckProductDimensions(this, right, transpose, result);

      DenseVector<T> denseRight = right.AsDenseVector();

      var denseResult = result as DenseVector<T>;
      if (ReferenceEquals(denseResult, null))
        denseResult = Vector<T>.Create(RowCount);

      // A symmetric matrix equals its transpose, so the transpose flag needs no handling here.
      CoreImplementations<T>.LinearAlgebra.SymmetricMultiplyAndAddInPlace(StorageTriangle, RowCount,
        Operations<T>.One, storage, denseRight.Storage, Operations<T>.Zero, denseResult.Storage);

      return denseResult.CopyTo(result);
    }

    protected internal override Vector<T> MultiplyAndAddAsLeftFactorCore(T leftFactor, Vector<T> left,
      T productFactor, TransposeOperation transpose, Vector<T> rightFactor, Vector<T> result) {

      ThrowHelper.CheckProductDimensions(this, rightFactor, transpose, result);

      DenseVector<T> denseRight = rightFactor.AsDenseVector();
      
      var denseResult = result as DenseVector<T>;
      if (ReferenceEquals(denseResult, null))
        denseResult = Vector<T>.Create(RowCount);
      left.CopyTo(denseResult);

      // Computes result = leftFactor*left + productFactor*A*right.
      CoreImplementations<T>.LinearAlgebra.SymmetricMultiplyAndAddInPlace(StorageTriangle, RowCount,
        productFactor, storage, denseRight.Storage, leftFactor, denseResult.Storage);

      return denseResult.CopyTo(result);
    }
    
    #endregion

    /// <summary>
    /// The transpose of a symmetric matrix is itself, so only a shallow copy is returned.
    /// </summary>
    public override Matrix<T> Transpose() {
      return ShallowCopy();
    }

    public override CholeskyDecomposition<T> GetCholeskyDecomposition(bool overwriteMatrix) {
      return DecompositionFactory<T>.Instance.CreateCholesky(this, overwriteMatrix);
    }

    public override IndefiniteDecomposition<T> GetSymmetricIndefiniteDecomposition(bool overwriteMatrix) {
      return DecompositionFactory<T>.Instance.CreateSymmetricIndefinite(this, overwriteMatrix);
    }

    public override EigenvalueDecomposition<T> GetEigenvalueDecomposition(bool overwriteMatrix) {
      return DecompositionFactory<T>.Instance.CreateEigenvalue(this, overwriteMatrix);
    }

    public override Vector<T> SolveInto(TransposeOperation operation, Vector<T> rightHandSide, Vector<T> result) {
      LinearOperator<T>.CheckNotNull(rightHandSide, "rightHandSide");

      // Cholesky is tried first; when it fails, as for a matrix that is not positive definite, the
      // indefinite decomposition is used instead.
      CholeskyDecomposition<T> choleskyDecomposition = GetCholeskyDecomposition();
      if (choleskyDecomposition.TryDecompose())
        return choleskyDecomposition.SolveInto(operation, rightHandSide, result);
      else
        return GetSymmetricIndefiniteDecomposition().SolveInto(operation, rightHandSide, result);
    }

    public override Matrix<T> SolveInto(TransposeOperation operation, Matrix<T> rightHandSide, Matrix<T> result) {
      LinearOperator<T>.CheckNotNull(rightHandSide, "rightHandSide");

      CholeskyDecomposition<T> choleskyDecomposition = GetCholeskyDecomposition();
      if (choleskyDecomposition.TryDecompose())
        return choleskyDecomposition.SolveInto(operation, rightHandSide, result);
      else
        return GetSymmetricIndefiniteDecomposition().SolveInto(operation, rightHandSide, result);
    }

    public override T GetDeterminant() {
      CholeskyDecomposition<T> choleskyDecomposition = GetCholeskyDecomposition();
      if (choleskyDecomposition.TryDecompose())
        return choleskyDecomposition.GetDeterminant();
      else
        return GetSymmetricIndefiniteDecomposition().GetDeterminant();
    }

    public override Matrix<T> GetInverse(bool overwrite) {
      // The Cholesky attempt works on a copy, so a failed attempt leaves the matrix intact for the
      // indefinite decomposition.
      CholeskyDecomposition<T> cholesky = GetCholeskyDecomposition(false);
      if (cholesky.TryDecompose())
        return cholesky.GetInverse(true);
      else {
        IndefiniteDecomposition<T> symmetricIndefinite =
          GetSymmetricIndefiniteDecomposition(overwrite);
        return symmetricIndefinite.GetInverse(true);
      }
    }

    public override bool IsSingular() {
      CholeskyDecomposition<T> choleskyDecomposition = GetCholeskyDecomposition();
      if (choleskyDecomposition.TryDecompose())
        return choleskyDecomposition.IsSingular();
      else
        return GetSymmetricIndefiniteDecomposition().IsSingular();
    }

    public override T EstimateConditionNumber() {
      CholeskyDecomposition<T> choleskyDecomposition = GetCholeskyDecomposition();
      if (choleskyDecomposition.TryDecompose())
        return choleskyDecomposition.EstimateConditionNumber();
      else
        return GetSymmetricIndefiniteDecomposition().EstimateConditionNumber();
    }

    /// <summary>
    /// Gets the a vector containing the eigenvalues of this symmetric matrix.
    /// </summary>
    /// <returns>A vector containing the eigenvalues of the symmetric matrix.</returns>
    public DenseVector<T> GetEigenvalues() {
      return GetEigenvalueDecomposition().Eigenvalues.AsDenseVector();
    }

    internal Array2D<T> Storage {
      get { return storage; }
    }

    [SecurityPermission(SecurityAction.LinkDemand, SerializationFormatter = true)]
    public override void GetObjectData(SerializationInfo info, StreamingContext context) {
      if (ReferenceEquals(info, null))
        throw new ArgumentNullException("info");

      base.GetObjectData(info, context);

      // The full matrix is serialized as an array, and the deserializing constructor reads it back
      // with leading dimension RowCount.
      T[] values = ToArray();
      info.AddValue("uplo", ((int)StorageTriangle));
      info.AddValue("values", values, values.GetType());
    }

    
    #region private class: DebugView
    /// <summary>
    /// Debugger view showing rows, columns and which triangle is stored.
    /// </summary>
    class DebugView {
      SymmetricMatrix<T> matrix;
      public DebugView(SymmetricMatrix<T> matrix) {
        this.matrix = matrix;
      }
      public RowCollection<T> Rows {
        get { return matrix.Rows; }
      }

      public ColumnCollection<T> Columns {
        get { return matrix.Columns; }
      }
    
      public MatrixTriangle StorageTriangle {
        get { return matrix.StorageTriangle; }
      }
    }
    #endregion
  }
}
