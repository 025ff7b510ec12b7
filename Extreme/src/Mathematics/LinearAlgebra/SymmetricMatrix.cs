#region Using directives

using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Runtime.InteropServices;
using System.Security;

using Extreme.Collections;


using System.Runtime.Serialization;
using System.Security.Permissions;
using System.Linq;

#endregion

namespace Extreme.Mathematics.LinearAlgebra
{
  /// <summary>
  /// Represents a symmetric matrix.
  /// </summary>
  [Serializable]
  [DebuggerTypeProxy(typeof(DebuggerProxy))]
  public sealed class SymmetricMatrix : Matrix, IDoubleStorage, IPermutable, ISerializable
  {
    private static Extreme.Mathematics.Implementation.LinearAlgebraOperations<double, DoubleComplex> CoreLinearAlgebra => Extreme.Mathematics.CoreImplementations.LinearAlgebra;

    #region Private fields

    /// <summary>
    /// Only the triangle named by triangleMode is read or written; the other half of the array is
    /// never kept in step with it.
    /// </summary>
    private Array2D<double> storage;
    /// <summary>
    /// Every read, write and scaling path tests this field, so changing it without re-laying out
    /// the storage makes the matrix read elements from the wrong half.
    /// </summary>
    internal MatrixTriangle triangleMode = MatrixTriangle.Upper;

    #endregion

    #region Constructors

    /// <summary>
    /// Creates a new instance of the <see cref="SymmetricMatrix"/> class.
    /// </summary>
    /// <param name="dimension"></param>
    [Obsolete("Use the corresponding Matrix.CreateSymmetric() method instead.")]
    public SymmetricMatrix(int dimension)
      : base(dimension, dimension)
    {
      this.storage = new Array2D<double>(dimension, dimension);
    }

    /// <summary>
    /// Creates a new instance of the <see cref="SymmetricMatrix"/> class.
    /// </summary>
    /// <param name="dimension"></param>
    /// <param name="values"></param>
    /// <param name="triangleMode"></param>
    [Obsolete("Use the corresponding Matrix.CreateSymmetric() method instead.")]
    public SymmetricMatrix(int dimension, double[] values, MatrixTriangle triangleMode)
      : this(dimension, values, triangleMode, true)
    {
    }

    /// <summary>
    /// Creates a new instance of the <see cref="SymmetricMatrix"/> class.
    /// </summary>
    /// <param name="dimension"></param>
    /// <param name="values"></param>
    /// <param name="triangleMode"></param>
    /// <param name="reuseComponentArray"></param>
    [Obsolete("Use the corresponding Matrix.CreateSymmetric() method instead.")]
    public SymmetricMatrix(
      int dimension, double[] values, MatrixTriangle triangleMode, bool reuseComponentArray)
      : base(dimension, dimension)
    {
      // The array is taken as packed column-major with offset 0 and leading dimension equal to the
      // dimension. Without a clone the caller's array stays shared.
      this.storage = new Array2D<double>(values, 0, this.RowCount);
      this.triangleMode = triangleMode;

      if (!reuseComponentArray)
        this.CloneData();
    }

    internal SymmetricMatrix(int dimension,
      double[] values, MatrixTriangle triangleMode,
      int startIndex, int leadingDimension,
      bool reuseComponentArray)
      : base(dimension, dimension)
    {
      this.storage = new Array2D<double>(values, startIndex, leadingDimension);
      this.triangleMode = triangleMode;

      if (!reuseComponentArray)
        this.CloneData();
    }

    /// <summary>
    /// The key names here must match those written in GetObjectData, or existing serialized data
    /// stops loading.
    /// </summary>
    SymmetricMatrix(SerializationInfo info, StreamingContext context)
      : base(info, context)
    {
      // Reinitialize from serialized data
      this.triangleMode = (MatrixTriangle)info.GetInt32("uplo");
      double[] values = (double[])info.GetValue("values", typeof(double[]));
      // The stored values are treated as packed column-major with offset 0 and leading dimension
      // RowCount.
      this.storage = new Array2D<double>(values, 0, this.RowCount);
    }

    #endregion

    #region Public static methods

    #region Matrix Extraction

    /// <summary>
    /// Extracts a square, symmetric matrix from a given dense matrix, starting at the
    /// upper-left corner and spanning all its rows.
    /// </summary>
    /// <param name="matrix">The matrix from which to extract the submatrix.</param>
    /// <param name="triangleMode"></param>
    /// <param name="reuseComponentArray"></param>
    /// <returns>A <see cref="SymmetricMatrix"/> that represents the extracted matrix.</returns>
    public static SymmetricMatrix Extract(
      DenseMatrix matrix,
      MatrixTriangle triangleMode,
      bool reuseComponentArray)
    {
      return Extract(matrix, matrix.RowCount, 0, 0, triangleMode, reuseComponentArray);
    }

    /// <summary>
    /// Extracts a square, symmetric sub-matrix from a given matrix, using the specified submatrix dimension
    /// and upper-left corner.
    /// </summary>
    /// <param name="matrix">The matrix from which to extract the submatrix.</param>
    /// <param name="dimension"></param>
    /// <param name="startRow"></param>
    /// <param name="startColumn"></param>
    /// <param name="triangleMode"></param>
    /// <param name="reuseComponentArray"></param>
    /// <returns>A <see cref="SymmetricMatrix"/> that represents the extracted matrix.</returns>
    public static SymmetricMatrix Extract(
      DenseMatrix matrix, int dimension,
      int startRow, int startColumn,
      MatrixTriangle triangleMode,
      bool reuseComponentArray)
    {
      if (matrix == null)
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

      SymmetricMatrix result;
      if (matrix.ElementOrder == MatrixElementOrder.ColumnMajor)
      {
        // The view shares the dense matrix's array: corner (startRow, startColumn) lies at
        // startRow + increment * startColumn, and the leading dimension is kept so column steps
        // line up with the source.
        result = new SymmetricMatrix(dimension,
          matrix.StorageArray, triangleMode,
          matrix.StorageOffset + startRow + matrix.StorageIncrement * startColumn, matrix.StorageIncrement,
          true);
      }
      else
      {
        // A row-major block read column-major is its transpose, so the stored upper triangle
        // appears as the lower one. Flipping the mode keeps the same logical elements in the
        // chosen triangle.
        var newTriangleMode = (triangleMode == MatrixTriangle.Upper) ?
          MatrixTriangle.Lower : MatrixTriangle.Upper;
        // In row-major layout row r starts at r times the increment, so the corner offset is
        // startRow * increment + startColumn, and the same increment serves as the column-major
        // leading dimension of the transposed view. Example: increment 10, start (2,3) gives
        // offset 23.
        result = new SymmetricMatrix(dimension,
          matrix.StorageArray, newTriangleMode,
          matrix.StorageOffset + startRow * matrix.StorageIncrement + startColumn, matrix.StorageIncrement,
          true);
      }

      // Until the copy is made, writes through the result change the source matrix and the reverse
      // holds as well.
      if (!reuseComponentArray)
        result.CloneData();
      return result;
    }

    /// <summary>
    /// Extracts a square, symmetric sub-matrix from a given matrix, using the specified submatrix dimension
    /// and upper-left corner.
    /// </summary>
    /// <param name="matrix">The matrix from which to extract the submatrix.</param>
    /// <param name="dimension"></param>
    /// <param name="startRow"></param>
    /// <param name="startColumn"></param>
    /// <param name="triangleMode"></param>
    /// <returns>A <see cref="SymmetricMatrix"/> that represents the extracted matrix.</returns>
    public static SymmetricMatrix Extract(
      Matrix matrix, int dimension,
      int startRow, int startColumn,
      MatrixTriangle triangleMode)
    {
      if (matrix == null)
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

      // Unlike the DenseMatrix overload, this one always copies, so it works for any Matrix but
      // never shares storage.
      var result = Matrix.CreateSymmetric(dimension);

      // Upper mode reads each source row from the diagonal rightward; that is the same data as
      // column i of the symmetric result from row i down. Lower mode reads the source column from
      // the diagonal down.
      if (triangleMode == MatrixTriangle.Upper)
      {
        for (int i = 0; i < dimension; i++)
          matrix.GetRow(startRow + i, startColumn + i, startColumn + dimension - 1).CopyTo(result.GetColumn(i, i, dimension - 1));
      }
      else
      {
        for (int i = 0; i < dimension; i++)
          matrix.GetColumn(startColumn + i, startRow + i, startRow + dimension - 1).CopyTo(result.GetColumn(i, i, dimension - 1));
      }

      return result;
    }

    #endregion

    #region FromOuterProduct

    /// <summary>
    /// Computes the outer product of the specified matrix with itself and returns it in the form of
    /// a symmetric matrix.
    /// </summary>
    /// <param name="matrix"></param>
    /// <returns>X X^T.</returns>
    public static SymmetricMatrix FromOuterProduct(Matrix matrix)
    {
      return FromOuterProduct(matrix, MatrixOperationSide.Left);
    }

    /// <summary>
    /// Computes the outer product of the specified matrix with itself and returns it in the form of
    /// a symmetric matrix.
    /// </summary>
    /// <param name="matrix"></param>
    /// <param name="side"></param>
    /// <returns></returns>
    public static SymmetricMatrix FromOuterProduct(Matrix matrix, MatrixOperationSide side)
    {
      if (matrix == null)
        throw new ArgumentNullException("matrix");

      // Left computes X^T X, whose size is the column count; k is the length of the inner sum.
      // Right swaps the roles.
      int n = (side == MatrixOperationSide.Left) ? matrix.ColumnCount : matrix.RowCount;
      int k = (side == MatrixOperationSide.Left) ? matrix.RowCount : matrix.ColumnCount;
      var result = Matrix.CreateSymmetric(n);

      var denseMatrix = matrix as DenseMatrix;
      if (denseMatrix != null)
      {
        // Special implementation for dense matrices.
        if (denseMatrix.elementOrder == MatrixElementOrder.RowMajor)
          side = (side == MatrixOperationSide.Left) ? MatrixOperationSide.Right : MatrixOperationSide.Left;

        if (side == MatrixOperationSide.Left)
        {
          // The rank-k update is C = 1 * A^T A + 0 * C. Beta is 0, so the freshly created result
          // need not be cleared.
          CoreLinearAlgebra.SymmetricRankUpdate(
            result.triangleMode,
            TransposeOperation.Transpose,
            n, k, 1,
            denseMatrix.Storage,
            0, result.Storage);
        }
        else
        {
          CoreLinearAlgebra.SymmetricRankUpdate(
            result.triangleMode,
            TransposeOperation.None,
            n, k, 1,
            denseMatrix.Storage,
            0, result.Storage);
        }
      }
      else
      {
        int column = 0;
        if (side == MatrixOperationSide.Left)
        {
          foreach (var vector in matrix.Columns)
          {
            // The diagonal is the squared norm, and only entries to the right are set. SetValue
            // mirrors them, so each pair is computed once.
            result[column, column] = vector.NormSquared();
            // Every step fetches column k2 again; the cost is O(n^2) dot products of length k.
            for (int k2 = column + 1; k2 < n; k2++)
              result[column, k2] = vector.DotProduct(matrix.GetColumn(k2));
            column++;
          }
        }
        else
        {
          foreach (var vector in matrix.Rows)
          {
            result[column, column] = vector.NormSquared();
            for (int k2 = column + 1; k2 < n; k2++)
              result[column, k2] = vector.DotProduct(matrix.GetRow(k2));
            column++;
          }
        }
      }

      return result;
    }

    /// <summary>
    /// Computes the outer product of the specified matrix with itself, putting a given
    /// middle factor in the middle, and returns it in the form of
    /// a symmetric matrix.
    /// </summary>
    /// <param name="matrix"></param>
    /// <param name="middleMatrix"></param>
    /// <param name="side"></param>
    /// <returns>For MatrixOperationSide.Left, X M X^T. For MatrixOperationSide.Right,
    /// X^T M X.</returns>
    public static SymmetricMatrix FromOuterProduct(
      Matrix matrix, Matrix middleMatrix, MatrixOperationSide side)
    {
      if (matrix == null)
        throw new ArgumentNullException("matrix");

      int n = (side == MatrixOperationSide.Left) ? matrix.ColumnCount : matrix.RowCount;
      int k = (side == MatrixOperationSide.Left) ? matrix.RowCount : matrix.ColumnCount;
      var result = Matrix.CreateSymmetric(n);

      var denseMatrix = matrix as DenseMatrix;
      if (denseMatrix != null)
      {
        // Special implementation for dense matrices.
        if (denseMatrix.elementOrder == MatrixElementOrder.RowMajor)
          side = (side == MatrixOperationSide.Left) ?
            MatrixOperationSide.Right : MatrixOperationSide.Left;

        if (side == MatrixOperationSide.Left)
        {
          CoreLinearAlgebra.SymmetricRankUpdate(
            result.triangleMode,
            TransposeOperation.Transpose,
            n, k, 1,
            denseMatrix.Storage,
            0, result.Storage);
        }
        else
        {
          CoreLinearAlgebra.SymmetricRankUpdate(
            result.triangleMode,
            TransposeOperation.None,
            n, k, 1,
            denseMatrix.Storage,
            0, result.Storage);
        }
      }
      else
      {
        // The middle matrix is only used on this generic path. The dense path ignores it and
        // computes the plain outer product.
        int column = 0;
        var vector1 = Vector.Create(k);
        var vector2 = Vector.Create(n);
        if (side == MatrixOperationSide.Left)
        {
          foreach (var vector in matrix.Columns)
          {
            middleMatrix.AddProductToVector(1, vector, TransposeOperation.None, 0, vector1);
            matrix.AddProductToVector(1, vector1, TransposeOperation.Transpose, 0, vector2);
            for (int j = column; j < n; j++)
              result[column, j] = vector2[j];
            column++;
          }
        }
        else
        {
          foreach (var vector in matrix.Rows)
          {
            middleMatrix.AddProductToVector(1, vector, TransposeOperation.None, 0, vector1);
            matrix.AddProductToVector(1, vector1, TransposeOperation.None, 0, vector2);
            for (int j = column; j < n; j++)
              result[column, j] = vector2[j];
            column++;
          }
        }
      }

      return result;
    }

    #endregion

    #endregion

    #region Public properties

    /// <summary>
    /// Gets the triangle part of the matrix represented explicitly.
    /// </summary>
    public MatrixTriangle TriangleMode
    {
      get { return triangleMode; }
    }

    #endregion

    #region Public overridden methods

    /// <summary>
    /// Gets the element order of this matrix.
    /// </summary>
    public override MatrixElementOrder ElementOrder
    {
      get { return MatrixElementOrder.ColumnMajor; }
    }

    /// <summary>
    /// Gets a Boolean value indicating whether a given element in the matrix
    /// may be modified.
    /// </summary>
    /// <param name="row"></param>
    /// <param name="column"></param>
    /// <returns>true if the element may be modified; otherwise, false.</returns>
    public override bool IsElementWritable(int row, int column)
    {
      return true;
    }

    /// <summary>
    /// Gets a Boolean value indicating whether this matrix is symmetrical.
    /// </summary>
    /// <value><c>true</c> if this matrix is symmetrical. Otherwise, <c>false</c>.</value>
    /// <remarks>The <see cref="SymmetricMatrix"/> should always return <c>true</c>.
    /// It may be necessary to override this property in derived classes as well.</remarks>
    public override bool IsSymmetrical
    {
      get
      {
        return true;
      }
    }

    /// <summary>
    /// Gets a Boolean value indicating whether this matrix is sparse.
    /// </summary>
    /// <value><c>true</c> if this matrix is sparse. Otherwise, <c>false</c>.</value>
    public override bool IsSparse
    {
      get
      {
        return false;
      }
    }

    /// <summary>
    /// Column-major addressing: element (row, column) sits at offset + row + column *
    /// leadingDimension.
    /// </summary>
    int StorageIndexOf(int row, int column)
    {
      return storage.Offset + row + column * storage.LeadingDimension;
    }

    /// <summary>
    /// Gets the value of the matrix element at the specified position.
    /// </summary>
    /// <param name="row">The row.</param>
    /// <param name="column">The column.</param>
    /// <returns></returns>
    public override double GetValue(int row, int column)
    {
      // Mirrored elements come from the stored triangle: with Upper mode, (3,1) is read from
      // stored (1,3).
      if (row <= column)
      {
        return (triangleMode == MatrixTriangle.Upper) ? storage[row, column] : storage[column, row];
      }
      else
      {
        return (triangleMode == MatrixTriangle.Upper) ? storage[column, row] : storage[row, column];
      }
    }

    /// <summary>
    /// Sets the matrix element at the specified position to the given value.
    /// </summary>
    /// <param name="value">The value to set.</param>
    /// <param name="row">The row.</param>
    /// <param name="column">The column.</param>
    public override void SetValue(double value, int row, int column)
    {
      // The diagonal takes the else branch in both modes. With row == column both indices are
      // equal, so either way the same cell is written.
      if (triangleMode == MatrixTriangle.Upper)
      {
        if (row < column)
          this.storage[row, column] = value;
        else
          this.storage[column, row] = value;
      }
      else
      {
        if (row < column)
          this.storage[column, row] = value;
        else
          this.storage[row, column] = value;
      }
    }

    /// <summary>
    /// Interchanges the rows and columns in the matrix.
    /// </summary>
    /// <param name="permutation"></param>
    /// <returns></returns>
    /// <remarks>Since this method works in place, the matrix itself is returned for convenience.</remarks>
    public override Matrix PermuteRowsAndColumns(Permutation permutation)
    {
      permutation.Apply(this);
      return this;
    }

    /// <summary>
    /// Interchanges two rows and columns of the matrix.
    /// </summary>
    /// <param name="index1">The first index.</param>
    /// <param name="index2">The second index.</param>
    public void SwapRowsAndColumns(int index1, int index2)
    {
      if (index1 < 0 || index1 >= this.RowCount)
        throw new ArgumentOutOfRangeException("index1");
      if (index2 < 0 || index2 >= this.RowCount)
        throw new ArgumentOutOfRangeException("index2");
      if (index1 == index2)
        return;
      // The swap code below assumes index1 < index2 so it can split each row into parts before,
      // between and after the two diagonals.
      if (index2 < index1)
      {
        int temp = index1;
        index1 = index2;
        index2 = temp;
      }
      // Diagonal entries simply trade places. The off-diagonal entries of rows and columns index1
      // and index2 are exchanged in the three segments that follow.
      int diagonalStorageIndex1 = storage.GetIndex(index1, index1);
      int diagonalStorageIndex2 = storage.GetIndex(index2, index2);
      var a = storage.Values[diagonalStorageIndex1];
      storage.Values[diagonalStorageIndex1] = storage.Values[diagonalStorageIndex2];
      storage.Values[diagonalStorageIndex2] = a;

      if (TriangleMode == MatrixTriangle.Upper)
      {
        // index1 is above index2.

        // Components before index1.
        CoreLinearAlgebra.Swap(index1, storage.Column(index1), storage.Column(index2));

        // Components between diagonal1 and diagonal2.
        CoreLinearAlgebra.Swap(index2 - index1 - 1,
          storage.RowFrom(index1, index1 + 1), storage.ColumnFrom(index1 + 1, index2));

        // Components after diagonal2.
        CoreLinearAlgebra.Swap(this.ColumnCount - (index2 + 1),
          storage.RowFrom(index1, index2 + 1), storage.RowFrom(index2, index2 + 1));
      }
      else
      {
        // Components before index1.
        CoreLinearAlgebra.Swap(index1, storage.Row(index1), storage.Row(index2));

        // Components between diagonal1 and diagonal2.
        CoreLinearAlgebra.Swap(index2 - index1 - 1,
          storage.ColumnFrom(index1 + 1, index1), storage.RowFrom(index2, index1 + 1));

        // Components after diagonal2.
        CoreLinearAlgebra.Swap(this.ColumnCount - (index2 + 1),
          storage.ColumnFrom(index2 + 1, index1), storage.ColumnFrom(index2 + 1, index2));
      }
    }

    /// <summary>
    /// Extracts a submatrix from this matrix.
    /// </summary>
    /// <param name="startRow">The start row.</param>
    /// <param name="endRow">The end row.</param>
    /// <param name="rowStride">The row stride.</param>
    /// <param name="startColumn">The start column.</param>
    /// <param name="endColumn">The end column.</param>
    /// <param name="columnStride">The column stride.</param>
    /// <param name="transposeOperation"></param>
    /// <returns>A <see cref="Matrix"/> containing the submatrix.</returns>
    public override Matrix GetSubmatrix(int startRow, int endRow, int rowStride, int startColumn, int endColumn, int columnStride, TransposeOperation transposeOperation)
    {
      // A contiguous square block on the diagonal is itself symmetric and can share this storage.
      // Any other selection goes through the general base implementation.
      bool areSameDimensions = (startRow == startColumn && endRow == endColumn && rowStride == 1 &&
        columnStride == 1 && startRow <= endRow);
      if (!areSameDimensions)
      {
        return base.GetSubmatrix(
          startRow, endRow, rowStride, startColumn, endColumn, columnStride, transposeOperation);
      }

      if (startRow < 0 || startRow >= this.RowCount)
        throw new ArgumentOutOfRangeException("startRow");
      if (endRow < 0 || endRow >= this.RowCount)
        throw new ArgumentOutOfRangeException("endRow");

      // Stepping one row and one column moves 1 + leadingDimension in the array, so diagonal
      // element startRow is at offset + startRow * (1 + ld). Example: ld 5, startRow 2 gives
      // offset + 12.
      int dimension = 1 + endRow - startRow;
      // The returned matrix is a view, so writes to it change this matrix.
      return new SymmetricMatrix(
        dimension, storage.Values, this.triangleMode,
        storage.Offset + startRow * (1 + storage.LeadingDimension), storage.LeadingDimension,
        true);
    }

    /// <summary>
    /// Extracts a row vector from this matrix.
    /// </summary>
    /// <param name="row">The row.</param>
    /// <param name="startColumn">The start column.</param>
    /// <param name="endColumn">The end column.</param>
    /// <param name="columnStride">The column stride.</param>
    /// <param name="intent">Whether to access the internal storage directly, or to work on a copy
    /// of the columns. <see cref="Intent"/></param>
    /// <returns>A <see cref="Vector"/> containing the row.</returns>
    public override Vector GetRow(int row, int startColumn, int endColumn, int columnStride, Intent intent)
    {
      // This has to be a special case, as we always keep only the
      // main parts of the matrix.
      if (columnStride != 1 ||
        (row < startColumn != row < endColumn && row != startColumn &&
        row != endColumn))
      {
        // A range that crosses the diagonal would span both triangles and cannot be one strided
        // slice. Such ranges, and non-unit strides, are assembled by the base class.
        return base.GetRow(row, startColumn, endColumn, columnStride, intent);
      }

      if (row < 0 || row >= this.RowCount)
        throw new ArgumentOutOfRangeException("row");
      if (startColumn < 0 || startColumn >= this.ColumnCount)
        throw new ArgumentOutOfRangeException("startColumn");
      if (endColumn < 0 || endColumn >= this.ColumnCount)
        throw new ArgumentOutOfRangeException("endColumn");

      int length = 1 + endColumn - startColumn;
      // When the whole range lies on one side of the diagonal, the row is a contiguous run in the
      // stored triangle or a run of one stored column. The stride is 1 or the leading dimension
      // depending on the mode.
      if (row <= startColumn)
      {
        if (triangleMode == MatrixTriangle.Lower)
          return new DenseVector(length,
            storage.Values, storage.Offset + row * storage.LeadingDimension + startColumn,
            1);
        else
          return new DenseVector(length,
            storage.Values, storage.Offset + startColumn * storage.LeadingDimension + row,
            storage.LeadingDimension);
      }
      else
      {
        if (triangleMode == MatrixTriangle.Upper)
          return new DenseVector(length,
            storage.Values, storage.Offset + row * storage.LeadingDimension + startColumn,
            1);
        else
          return new DenseVector(length,
            storage.Values, storage.Offset + startColumn * storage.LeadingDimension + row,
            storage.LeadingDimension);
      }
    }

    /// <summary>
    /// Extracts a column vector from this matrix.
    /// </summary>
    /// <param name="column">The column.</param>
    /// <param name="startRow">The start row.</param>
    /// <param name="endRow">The end row.</param>
    /// <param name="rowStride">The row stride.</param>
    /// <param name="intent">Whether to access the interal storage directly, or to work on a copy
    /// of the column. <see cref="Intent"/></param>
    /// <returns>A <see cref="Vector"/> containing the column.</returns>
    public override Vector GetColumn(int column, int startRow, int endRow, int rowStride, Intent intent)
    {
      // This has to be a special case, as we always keep only the
      // main parts of the matrix.
      if (rowStride != 1 ||
        (column < startRow != column < endRow && column != startRow &&
        column != endRow))
      {
        return base.GetColumn(column, startRow, endRow, rowStride, intent);
      }

      if (column < 0 || column >= this.ColumnCount)
        throw new ArgumentOutOfRangeException("column");
      if (startRow < 0 || startRow >= this.RowCount)
        throw new ArgumentOutOfRangeException("startRow");
      if (endRow < 0 || endRow >= this.RowCount)
        throw new ArgumentOutOfRangeException("endRow");

      int length = 1 + endRow - startRow;
      // This mirrors GetRow: a column segment on one side of the diagonal is either a stored
      // column run or a stored row read with the leading dimension as stride.
      if (column <= startRow)
      {
        if (triangleMode == MatrixTriangle.Lower)
          return new DenseVector(length,
            storage.Values, storage.Offset + column * storage.LeadingDimension + startRow,
            1);
        else
          return new DenseVector(length,
            storage.Values, storage.Offset + startRow * storage.LeadingDimension + column,
            storage.LeadingDimension);
      }
      else
      {
        if (triangleMode == MatrixTriangle.Upper)
          return new DenseVector(length,
            storage.Values, storage.Offset + column * storage.LeadingDimension + startRow,
            1);
        else
          return new DenseVector(length,
            storage.Values, storage.Offset + startRow * storage.LeadingDimension + column,
            storage.LeadingDimension);
      }
    }

    /// <summary>
    /// Returns a vector containing the diagonal at the specified index.
    /// </summary>
    /// <param name="index">The index.</param>
    /// <param name="intent">Whether to access the matrix data directly or
    /// to work on a copy. <see cref="Intent"/></param>
    /// <returns></returns>
    public override Vector GetDiagonal(int index, Intent intent)
    {
      if (index <= -RowCount)
        throw new ArgumentOutOfRangeException("index");
      if (index >= ColumnCount)
        throw new ArgumentOutOfRangeException("index");
      // Diagonal k and diagonal -k hold the same values, so only the magnitude matters. The sign
      // is then chosen so the diagonal lies in the stored triangle.
      index = Math.Abs(index);
      DenseVector diagonal;
      if (triangleMode == MatrixTriangle.Lower)
        index = -index;
      // Positive index means superdiagonal: it starts at column index, offset index * ld. Negative
      // means subdiagonal starting at row -index. Both step 1 + ld.
      if (index > 0)
        diagonal = Vector.Create(Math.Min(RowCount, ColumnCount - index),
          storage.Values, storage.Offset + index * storage.LeadingDimension, 1 + storage.LeadingDimension);
      else
        diagonal = Vector.Create(Math.Min(RowCount + index, ColumnCount),
          storage.Values, storage.Offset - index, 1 + storage.LeadingDimension);

      // Without Copy the vector aliases the storage, and writes through it change the matrix.
      if (intent == Intent.Copy)
        diagonal = (DenseVector)diagonal.Clone();

      return diagonal;
    }

    /// <summary>
    /// Computes the matrix function of the matrix, using the given matrix function.
    /// </summary>
    /// <param name="function"></param>
    /// <returns></returns>
    /// <remarks>See Higham, N. J. 2008 Functions of Matrices. Theory and Computation. Philadelphia, PA: SIAM.</remarks>
    public SymmetricMatrix ApplyMatrixFunction(Func<double, double> function)
    {
      if (function == null)
        throw new ArgumentNullException("function");

      // f(A) = sum of f(lambda_i) v_i v_i^T over the eigenpairs. This relies on the eigenvectors
      // being orthonormal, which the symmetric decomposition provides.
      var eigen = this.GetEigenvalueDecomposition();
      var vmatrix = eigen.RealEigenvectors;
      var d = eigen.RealEigenvalues;
      var result = Matrix.CreateSymmetric(this.RowCount);

      for (int i = 0; i < this.RowCount; i++)
        result.AddOuterProduct(function(d[i]), vmatrix.GetColumn(i));
      return result;
    }

    internal Array2D<double> Storage
    {
      get { return storage; }
    }

    /// <summary>
    /// Copies the elements from the internal storage to a new storage array.
    /// </summary>
    /// <remarks>This method is for internal use only.</remarks>
    public override void CloneData()
    {
      // The new array is always tightly packed, dimension by dimension, whatever the old leading
      // dimension was. Only the active triangle is copied; the rest stays zero.
      var newStorage = new Array2D<double>(this.RowCount, this.ColumnCount);

      CoreLinearAlgebra.Copy(triangleMode, this.RowCount, this.RowCount,
        storage, newStorage);
      this.storage = newStorage;
    }

    #endregion

    #region Public methods

    /// <summary>
    /// Adds (subtracts, actually) the outer product of the specified vector to this matrix. The result
    /// overwrites the original content.
    /// </summary>
    /// <param name="vector">The vector.</param>
    /// <returns>The resulting matrix.</returns>
    /// <remarks>Since the operation is performed in place, yet needs to return a matrix, the method
    /// returns the instance on which the method was called for convenience.</remarks>
    /// <seealso cref="AddOuterProduct(Vector)"/>
    /// <seealso cref="AddOuterProduct(double, Vector)"/>
    /// <seealso cref="AddOuterProduct(double, Matrix)"/>
    public SymmetricMatrix SubtractOuterProduct(Vector vector)
    {
      return AddOuterProduct(-1, vector);
    }

    /// <summary>
    /// Adds the outer product of the specified vector to this matrix. The result
    /// overwrites the original content.
    /// </summary>
    /// <param name="vector"></param>
    /// <returns></returns>
    public SymmetricMatrix AddOuterProduct(Vector vector)
    {
      return AddOuterProduct(1, vector);
    }

    /// <summary>
    /// Adds the specified multiple of the outer product of the specified vector to
    /// this matrix. The result
    /// overwrites the original content.
    /// </summary>
    /// <param name="factor">The factor (alpha).</param>
    /// <param name="vector">The vector whose outer product to add.</param>
    /// <returns>The resulting matrix.</returns>
    /// <remarks>Since the operation is performed in place, yet needs to return a matrix, the method
    /// returns the instance on which the method was called for convenience.</remarks>
    public SymmetricMatrix AddOuterProduct(double factor, Vector vector)
    {
      if (vector == null)
        throw new ArgumentNullException("vector");
      if (vector.Length != this.RowCount)
        throw new DimensionMismatchException(DimensionType.Length, "vector", DimensionType.Row);

      // A zero factor returns before any type check or storage access, so the matrix is left
      // exactly as it was.
      if (factor == 0d)
        return this;

      // Special treatment for dense vectors.
      var denseVector = vector as DenseVector;
      if (!object.ReferenceEquals(denseVector, null))
      {
        CoreLinearAlgebra.SymmetricRankUpdate(
          this.triangleMode,
          this.RowCount, factor,
          denseVector.Storage,
          this.storage);
        return this;
      }

      var bandVector = vector as BandVector;
      if (!object.ReferenceEquals(bandVector, null))
      {
        // A band vector is nonzero only between startIndex and endIndex, so the update touches
        // just the diagonal block starting at (startIndex, startIndex).
        CoreLinearAlgebra.SymmetricRankUpdate(
          this.triangleMode,
          bandVector.endIndex - bandVector.startIndex, factor,
          bandVector.Storage,
          this.storage.From(bandVector.startIndex, bandVector.startIndex));
        return this;
      }
      else
      {
        denseVector = vector.ToDenseVector();
      }

      // Default implementation
      if (triangleMode == MatrixTriangle.Upper)
      {
        // Upper mode walks stored column segments that start on the diagonal. The view starts as
        // column 0 with length n and is moved one diagonal step per iteration.
        var currentColumn = Vector.Create(this.RowCount,
          storage.Values, storage.Offset, storage.LeadingDimension);
        for (int i = 0; i < vector.Length; i++)
        {
          // Row i of the triangle from the diagonal onward gets factor * x_i * x[i..].
          currentColumn.AddScaledInPlace(factor * vector[i], denseVector);
          // Advancing 1 + stride moves to the next diagonal element, and the length shrinks by
          // one. The dense vector is advanced in step so both cover indices i..n-1.
          currentColumn.Storage = new ArraySlice<double>(
            currentColumn.Storage.Values,
            currentColumn.Storage.Offset + 1 + currentColumn.Storage.Stride,
            currentColumn.Storage.Stride);
          currentColumn.Length--;
          // When the input was already dense this shifts the caller's vector in place. That is why
          // the dense case returns earlier and never reaches this loop.
          denseVector.Storage = denseVector.Storage.Increment();
          denseVector.Length--;
        }
      }
      else
      {
        var currentColumn = Vector.Create(this.RowCount,
          storage.Values, storage.Offset, 1);
        for (int i = 0; i < vector.Length; i++)
        {
          currentColumn.AddScaledInPlace(factor * vector[i], denseVector);
          currentColumn.Storage = new ArraySlice<double>(
            currentColumn.Storage.Values,
            currentColumn.Storage.Offset + 1 + currentColumn.Storage.Stride,
            currentColumn.Storage.Stride);
          currentColumn.Length--;
          denseVector.Storage = denseVector.Storage.Increment();
          denseVector.Length--;
        }
      }
      return this;
    }

    /// <summary>
    /// Adds the specified multiple of the outer product of the specified vectors to
    /// this matrix. The result
    /// overwrites the original content.
    /// </summary>
    /// <param name="factor">The factor (alpha).</param>
    /// <param name="vector1">The first vector.</param>
    /// <param name="vector2">The second vector.</param>
    /// <returns>The resulting matrix.</returns>
    public SymmetricMatrix AddSymmetricOuterProduct(
      double factor, Vector vector1, Vector vector2)
    {
      if (vector1 == null)
        throw new ArgumentNullException("vector1");
      if (vector2 == null)
        throw new ArgumentNullException("vector2");
      if (vector1.Length != this.RowCount)
        throw new DimensionMismatchException(DimensionType.Length, "vector1", DimensionType.Row);
      if (vector2.Length != this.RowCount)
        throw new DimensionMismatchException(DimensionType.Length, "vector2", DimensionType.Row);

      if (factor == 0d)
        return this;

      var denseVector1 = vector1 as DenseVector;
      if (object.ReferenceEquals(denseVector1, null))
        denseVector1 = vector1.ToDenseVector();

      var denseVector2 = vector2 as DenseVector;
      if (object.ReferenceEquals(denseVector2, null))
        denseVector2 = vector2.ToDenseVector();

      CoreLinearAlgebra.SymmetricRankUpdate(
        triangleMode,
        this.RowCount, factor,
        denseVector1.Storage,
        denseVector2.Storage,
        this.storage);

      return this;
    }

    /// <summary>
    /// Adds the specified multiple of the symmetric outer product of the two specified matrices to
    /// this matrix. The result
    /// overwrites the original content.
    /// </summary>
    /// <param name="factor">The factor (alpha).</param>
    /// <param name="matrix1">The first matrix.</param>
    /// <param name="matrix2">The second matrix.</param>
    /// <returns>The resulting matrix.</returns>
    public SymmetricMatrix AddSymmetricOuterProduct(
      double factor, Matrix matrix1, Matrix matrix2)
    {
      if (matrix1 == null)
        throw new ArgumentNullException("matrix1");
      if (matrix2 == null)
        throw new ArgumentNullException("matrix2");
      if (matrix1.ColumnCount != matrix2.ColumnCount)
        throw new DimensionMismatchException(
          DimensionType.Column, "matrix1", DimensionType.Column, "matrix2");
      if (matrix1.RowCount != this.RowCount)
        throw new DimensionMismatchException(
          DimensionType.Row, "matrix1", DimensionType.Row);
      if (matrix2.RowCount != this.RowCount)
        throw new DimensionMismatchException(
          DimensionType.Row, "matrix2", DimensionType.Row);

      if (factor == 0d)
        return this;

      var denseMatrix1 = matrix1 as DenseMatrix;
      if (object.ReferenceEquals(denseMatrix1, null))
        denseMatrix1 = matrix1.ToDenseMatrix();

      var denseMatrix2 = matrix2 as DenseMatrix;
      if (object.ReferenceEquals(denseMatrix2, null))
        denseMatrix2 = matrix2.ToDenseMatrix();

      // Both operands must be read with the same transpose flag, so a mixed pair is first
      // converted to one layout. Two row-major operands are handled by transposing instead.
      TransposeOperation transpose = TransposeOperation.None;
      if (denseMatrix1.elementOrder == MatrixElementOrder.RowMajor)
      {
        if (denseMatrix2.elementOrder == MatrixElementOrder.RowMajor)
        {
          transpose = TransposeOperation.Transpose;
        }
        else
        {
          denseMatrix1 = denseMatrix1.ToDenseMatrix();
        }
      }
      else
      {
        if (denseMatrix2.elementOrder == MatrixElementOrder.RowMajor)
        {
          denseMatrix2 = denseMatrix2.ToDenseMatrix();
        }
      }

      CoreLinearAlgebra.SymmetricRankUpdate(
        triangleMode, transpose,
        this.RowCount, matrix1.ColumnCount, factor,
        denseMatrix1.Storage, denseMatrix2.Storage, 1,
        this.storage);

      return this;
    }

    /// <summary>
    /// Adds (subtracts, actually) the outer product of the specified matrix to this matrix. The result
    /// overwrites the original content.
    /// </summary>
    /// <param name="matrix">The matrix.</param>
    /// <returns>The resulting matrix.</returns>
    /// <seealso cref="AddOuterProduct(Matrix)"/>
    /// <seealso cref="AddOuterProduct(double, Matrix)"/>
    /// <seealso cref="AddSymmetricOuterProduct(double, Matrix, Matrix)"/>
    public SymmetricMatrix SubtractOuterProduct(Matrix matrix)
    {
      return AddOuterProduct(-1, matrix);
    }

    /// <summary>
    /// Adds the outer product of the specified matrix to this matrix. The result
    /// overwrites the original content.
    /// </summary>
    /// <param name="matrix"></param>
    /// <returns></returns>
    public SymmetricMatrix AddOuterProduct(Matrix matrix)
    {
      return AddOuterProduct(1.0, matrix);
    }

    /// <summary>
    /// Adds the specified multiple of the outer product of the specified matrix to 
    /// this matrix. The result
    /// overwrites the original content.
    /// </summary>
    /// <param name="factor">The factor (&alpha;).</param>
    /// <param name="matrix">The matrix.</param>
    /// <returns>The resulting matrix.</returns>
    public SymmetricMatrix AddOuterProduct(double factor, Matrix matrix)
    {
      if (matrix == null)
        throw new ArgumentNullException("matrix");
      if (matrix.RowCount != this.RowCount)
        throw new DimensionMismatchException(DimensionType.Row, "matrix", DimensionType.Row);

      if (factor == 0d)
        return this;

      var denseMatrix = matrix as DenseMatrix;
      if (object.ReferenceEquals(denseMatrix, null))
        denseMatrix = matrix.ToDenseMatrix();

      // A row-major array read column-major is X^T, so the transpose flag restores X X^T.
      var transpose = (denseMatrix.elementOrder == MatrixElementOrder.ColumnMajor ?
        TransposeOperation.None : TransposeOperation.Transpose);

      CoreLinearAlgebra.SymmetricRankUpdate(
        triangleMode, transpose,
        this.RowCount, denseMatrix.ColumnCount, factor,
        denseMatrix.Storage, 1,
        this.storage);

      return this;
    }

    /// <summary>
    /// Multiplies the matrix with a given vector as if the matrix was symmetric.
    /// (Only the relevant triangular part is accessed.)
    /// The function returns X'AX.
    /// </summary>
    /// <param name="vector">The vector X.</param>
    /// <returns>The value of X'AX.</returns> 
    /// <exception cref="DimensionMismatchException"><paramref name="vector"/> does not
    /// have the required dimension.</exception>
    public double MultiplySymmetric(Vector vector)
    {
      // A null vector is not checked here; it fails when its Length is read. The result is the
      // quadratic form x^T A x.
      if (vector.Length != this.RowCount)
        throw new DimensionMismatchException(DimensionType.Length, "vector", DimensionType.Row);

      var vector2 = Vector.Create(vector.Length);
      var dst = this.AddProductToVector(1, vector, TransposeOperation.None, 0, vector2);
      return vector2.DotProduct(vector);
    }

    /// <summary>
    /// Scales the rows and columns of the matrix by factors given in a vector.
    /// </summary>
    /// <param name="factors"></param>
    /// <returns>Since the operation works in place, the object on which it is called is returned.</returns>
    public SymmetricMatrix ScaleRowsAndColumns(Vector factors)
    {
      // Scaling rows and then columns gives D A D: each stored element (i,j) is multiplied by f_i
      // * f_j, and diagonal elements by f_i squared.
      if (triangleMode == MatrixTriangle.Lower)
      {
        for (int i = 0; i < this.ColumnCount; i++)
        {
          CoreLinearAlgebra.MultiplyInPlace(
            this.ColumnCount - i, factors[i],
            storage.ColumnFrom(i, i));
        }

        for (int i = 0; i < this.RowCount; i++)
        {
          CoreLinearAlgebra.MultiplyInPlace(
            i + 1, factors[i],
            storage.Row(i));
        }
      }
      else
      {
        for (int i = 0; i < this.ColumnCount; i++)
        {
          CoreLinearAlgebra.MultiplyInPlace(
            i + 1, factors[i],
            storage.Column(i));
        }

        for (int i = 0; i < this.RowCount; i++)
        {
          CoreLinearAlgebra.MultiplyInPlace(
            this.RowCount - i, factors[i],
            storage.RowFrom(i, i));
        }
      }
      return this;
    }

    /// <summary>
    /// Scales the rows and columns of the matrix by factors given in a vector.
    /// </summary>
    /// <param name="factors"></param>
    /// <returns>Since the operation works in place, the object on which it is called is returned.</returns>
    public SymmetricMatrix UnscaleRowsAndColumns(Vector factors)
    {
      // The inverse of ScaleRowsAndColumns. A zero factor divides by zero and gives infinities or
      // NaN rather than an exception.
      if (triangleMode == MatrixTriangle.Lower)
      {
        for (int i = 0; i < this.ColumnCount; i++)
        {
          CoreLinearAlgebra.MultiplyInPlace(
            this.ColumnCount - i, 1 / factors[i],
            storage.ColumnFrom(i, i));
        }

        for (int i = 0; i < this.RowCount; i++)
        {
          CoreLinearAlgebra.MultiplyInPlace(
            i + 1, 1 / factors[i],
            storage.Row(i));
        }
      }
      else
      {
        for (int i = 0; i < this.ColumnCount; i++)
        {
          CoreLinearAlgebra.MultiplyInPlace(
            i + 1, 1 / factors[i],
            storage.Column(i));
        }

        for (int i = 0; i < this.RowCount; i++)
        {
          CoreLinearAlgebra.MultiplyInPlace(
            this.RowCount - i, 1 / factors[i],
            storage.RowFrom(i, i));
        }
      }
      return this;
    }

    /// <summary>
    /// Computed the product of the matrix with a number (scalar multiple).
    /// </summary>
    /// <param name="factor">The factor.</param>
    /// <returns>The product.</returns>
    /// <remarks>Since the operation modifies the matrix in place, this method returns
    /// the matrix itself for convenience.</remarks>
    public override Matrix Multiply(double factor)
    {
      // A factor of 1 skips all work. Any other factor scales only the stored triangle in place,
      // and this same object is returned.
      if (factor == 1d)
        return this;
      if (triangleMode == MatrixTriangle.Lower)
      {
        for (int i = 0; i < this.ColumnCount; i++)
          CoreLinearAlgebra.MultiplyInPlace(
            this.ColumnCount - i, factor,
            storage.ColumnFrom(i, i));
      }
      else
      {
        for (int i = 0; i < this.ColumnCount; i++)
          CoreLinearAlgebra.MultiplyInPlace(
            i + 1, factor,
            storage.Column(i));
      }
      return this;
    }

    /// <summary>
    /// Performs an elementwise multiplication of this matrix with another matrix, overwriting the
    /// product on this matrix.
    /// </summary>
    /// <param name="matrix">The other matrix to multiply with.</param>
    /// <returns>The resulting matrix. Since the operation modifies the matrix in place, this method returns
    /// the matrix itself for convenience.</returns>
    public override Matrix ElementwiseMultiplyInPlace(Matrix matrix)
    {
      if (matrix == null)
        throw new ArgumentNullException("matrix");
      if (!matrix.IsSymmetrical)
        throw new ArgumentException("'matrix' must be a symmetrical matrix.");
      if (this.RowCount != matrix.RowCount)
        throw new DimensionMismatchException(
          DimensionType.Row, "matrix", DimensionType.Row);
      if (this.ColumnCount != matrix.ColumnCount)
        throw new DimensionMismatchException(
          DimensionType.Column, "matrix", DimensionType.Column);

      // Walking only j <= i covers each symmetric pair once. SetValue stores it in whichever
      // triangle is active.
      for (int i = 0; i < this.RowCount; i++)
        for (int j = 0; j <= i; j++)
          this.SetValue(this.GetValue(i, j) * matrix.GetValue(i, j), i, j);

      return this;
    }

    #region Matrix matrix multiplication

    /// <summary>
    /// Multiplies this matrix with another matrix either from the left or from the right, returning
    /// the result in a new matrix.
    /// </summary>
    /// <param name="side"></param>
    /// <param name="transposeA"></param>
    /// <param name="transposeB"></param>
    /// <param name="matrix"></param>
    /// <returns></returns>
    public override Matrix Multiply(MatrixOperationSide side, TransposeOperation transposeA,
      TransposeOperation transposeB, Matrix matrix)
    {
      if (matrix == null)
        throw new ArgumentNullException("matrix");

      // Hand off to triangular matrix if necessary
      TriangularMatrix tmatrix = matrix as TriangularMatrix;
      // Triangular matrices handle the product themselves. Swapping the side and transposes turns
      // the request into the equivalent call made from the triangular operand.
      if (tmatrix != null)
      {
        // Change side and interchange transposes
        side = (side == MatrixOperationSide.Left) ?
          MatrixOperationSide.Right : MatrixOperationSide.Left;
        return matrix.Multiply(side, transposeB, transposeA, this);
      }

      // Check dimensions
      int rows, columns;
      MatrixElementOrder elementOrder;
      switch (transposeB)
      {
        case TransposeOperation.None:
        case TransposeOperation.Conjugate:
          elementOrder = MatrixElementOrder.ColumnMajor;
          break;
        default:
          elementOrder = MatrixElementOrder.RowMajor;
          break;
      }

      if (side == MatrixOperationSide.Right)
      {
        rows = this.RowCount;
        if (transposeB == TransposeOperation.None || transposeB == TransposeOperation.Conjugate)
        {
          if (this.ColumnCount != matrix.RowCount)
            throw new DimensionMismatchException(
              DimensionType.Row, "matrix", DimensionType.Column);
          columns = matrix.ColumnCount;
        }
        else
        {
          if (this.ColumnCount != matrix.ColumnCount)
            throw new DimensionMismatchException(
              DimensionType.Column, "matrix", DimensionType.Column);
          columns = matrix.RowCount;
        }
      }
      else
      {
        columns = this.RowCount;
        if (transposeB == TransposeOperation.None || transposeB == TransposeOperation.Conjugate)
        {
          if (matrix.ColumnCount != this.RowCount)
            throw new DimensionMismatchException(
              DimensionType.Column, "matrix", DimensionType.Row);
          rows = matrix.RowCount;
        }
        else
        {
          if (matrix.RowCount != this.RowCount)
            throw new DimensionMismatchException(
              DimensionType.Row, "matrix", DimensionType.Row);
          rows = matrix.ColumnCount;
        }
      }

      DenseMatrix denseMatrix = matrix as DenseMatrix;
      if (!object.ReferenceEquals(denseMatrix, null))
      {
        // A row-major operand is handled as the transpose of a column-major one: the transpose
        // flag and the result's element order are both flipped rather than copying data.
        if (denseMatrix.elementOrder == MatrixElementOrder.RowMajor)
        {
          // Reverse operation
          switch (transposeB)
          {
            case TransposeOperation.Conjugate:
            case TransposeOperation.None:
              transposeB = TransposeOperation.Transpose;
              break;
            default:
              transposeB = TransposeOperation.None;
              break;
          }
          elementOrder = (elementOrder == MatrixElementOrder.ColumnMajor) ?
            MatrixElementOrder.RowMajor : MatrixElementOrder.ColumnMajor;
        }
      }
      else
      {
        switch (transposeB)
        {
          case TransposeOperation.Conjugate:
          case TransposeOperation.None:
            denseMatrix = matrix.ToDenseMatrix();
            break;
          default:
            // Non-dense operands are materialized already transposed, so the core routine never
            // has to deal with a transpose flag for them.
            denseMatrix = matrix.Transpose().ToDenseMatrix();
            transposeB = TransposeOperation.None;
            break;
        }
      }

      DenseMatrix result = new DenseMatrix(rows, columns, elementOrder);

      if (denseMatrix.elementOrder == MatrixElementOrder.ColumnMajor)
      {
        // The core symmetric multiply follows the column-major convention. Flipping the side here
        // matches the operand layout chosen above; both branches depend on that layout choice.
        side = (side == MatrixOperationSide.Left) ?
          MatrixOperationSide.Right : MatrixOperationSide.Left;
        CoreLinearAlgebra.SymmetricMultiplyAndAddInPlace(
          side, triangleMode,
          rows, columns, 1,
          this.Storage, denseMatrix.Storage, 0, result.Storage);
      }
      else
      {
        CoreLinearAlgebra.SymmetricMultiplyAndAddInPlace(
          side, triangleMode,
          columns, rows,
          1, this.Storage, denseMatrix.Storage, 0, result.Storage);
      }
      return result;
    }

    #endregion

    #region Matrix vector multiplication

    /// <summary>
    /// Multiplies the matrix with a vector, optionally transposing, and adds the result to
    /// another vector scaled by a factor, placing the total result into the vector passed
    /// in as an argument.
    /// </summary>
    /// <param name="alpha"></param>
    /// <param name="vector"></param>
    /// <param name="trans"></param>
    /// <param name="beta"></param>
    /// <param name="resultVector"></param>
    /// <returns>α A x + β w</returns>
    public override DenseVector AddProductToVector(
      double alpha, Vector vector, TransposeOperation trans, double beta, DenseVector resultVector)
    {
      // Check params
      ThrowHelper.CheckProductDimensions(this, vector, trans, resultVector);
      if (object.ReferenceEquals(resultVector, null))
        resultVector = Vector.Create(this.RowCount);
      var denseVector = vector as DenseVector;
      if (object.ReferenceEquals(denseVector, null))
        denseVector = vector.ToDenseVector();

      // The transpose flag is not passed on, because A^T equals A for a symmetric matrix.
      CoreLinearAlgebra.SymmetricMultiplyAndAddInPlace(triangleMode,
        this.ColumnCount, alpha, storage, denseVector.Storage, beta, resultVector.Storage);
      return resultVector;
    }

    #endregion

    #region Transpose

    /// <summary>
    /// Returns the transpose of this matrix.
    /// </summary>
    public override Matrix Transpose()
    {
      // The transpose of a symmetric matrix is the matrix itself, so a shallow copy is enough.
      return this.ShallowCopy();
    }

    #endregion

    #region Decompositions

    /// <summary>
    /// Gets the Cholesky decomposition of the matrix.
    /// </summary>
    /// <param name="overwriteMatrix"><c>true</c> if the matrix on which the decomposition is
    /// based can be overwritten; otherwise, <c>false</c>.</param>
    /// <returns>A <see cref="CholeskyDecomposition"/> that can be used for solving systems of linear equations,
    /// compute the determinant and compute the inverse of the matrix.</returns>
    public override CholeskyDecomposition GetCholeskyDecomposition(bool overwriteMatrix)
    {
      return new DenseCholeskyDecomposition(this, overwriteMatrix);
    }

    /// <summary>
    /// Gets the symmetric indefinite decomposition of the matrix.
    /// </summary>
    /// <param name="overwriteMatrix"><c>true</c> if the matrix on which the decomposition is
    /// based can be overwritten; otherwise, <c>false</c>.</param>
    /// <returns>A <see cref="SymmetricIndefiniteDecomposition"/> that can be used for solving systems of linear
    /// equations, computing the determinant and computing the inverse of the matrix.</returns>
    public override SymmetricIndefiniteDecomposition GetSymmetricIndefiniteDecomposition(bool overwriteMatrix)
    {
      return new DenseSymmetricIndefiniteDecomposition(this, overwriteMatrix);
    }

    /// <summary>
    /// Gets the eigenvalue and right eigenvector decomposition of the matrix.
    /// </summary>
    /// <param name="overwriteMatrix">if set to <c>true</c> the matrix on which the decomposition is
    /// based can be overwritten</param>
    /// <returns>A <see cref="EigenvalueDecomposition"/> that can be used for computing the
    /// condition number or eigenvalues and eigenvectors of the matrix.</returns>
    public override EigenvalueDecomposition GetEigenvalueDecomposition(bool overwriteMatrix)
    {
      return new SymmetricEigenvalueDecomposition(this, overwriteMatrix);
    }

    #endregion

    #region Inverse, determinant and solving equations

    /// <summary>
    /// Solves systems of linear equations AX = B, where B is a vector, using the decomposition of A.
    /// </summary>
    /// <para>Equations are solved preferentially using direct methods.</para>
    /// <param name="rightHandSide">B.</param>
    /// <returns>X.</returns>
    /// <param name="overwrite">
    /// <c>true</c> if the decomposition may overwrite the right hand side, ending up
    /// being a function of the solution, or <c>false</c> if the right hand side must not be changed.</param>
    public override DenseVector Solve(DenseVector rightHandSide, bool overwrite)
    {
      if (rightHandSide == null)
        throw new ArgumentNullException("rightHandSide");

      // Cholesky is tried first because it is cheaper. A matrix that is not positive definite
      // falls back to a general dense solve of the full expanded matrix.
      var decomposition = this.GetCholeskyDecomposition();
      if (decomposition.TryDecompose())
      {
        return decomposition.Solve(rightHandSide, overwrite);
      }
      else
      {
        return this.ToDenseMatrix().Solve(rightHandSide, overwrite);
      }
    }

    /// <summary>
    /// Solves systems of linear equations AX = B, where B is a matrix, using the decomposition of A.
    /// </summary>
    /// <para>Equations are solved preferentially using direct methods.</para>
    /// <param name="rightHandSide">B.</param>
    /// <returns>X.</returns>
    /// <param name="overwrite">
    /// <c>true</c> if the decomposition may overwrite the right hand side, ending up
    /// being a function of the solution, or <c>false</c> if the right hand side must not be changed.</param>
    public override DenseMatrix Solve(DenseMatrix rightHandSide, bool overwrite)
    {
      if (rightHandSide == null)
        throw new ArgumentNullException("rightHandSide");

      var decomposition = this.GetCholeskyDecomposition();
      if (decomposition.TryDecompose())
      {
        return decomposition.Solve(rightHandSide, overwrite);
      }
      else
      {
        return this.ToDenseMatrix().Solve(rightHandSide, overwrite);
      }
    }

    /// <summary>
    /// Solve the system of linear algebraic equations X A^T = B.
    /// </summary>
    /// <param name="rightHandSide">B.</param>
    /// <param name="overwrite"><see langword="true"/> if the
    /// matrix B can be overwritten during the calculations.</param>
    /// <returns>X.</returns>
    public override DenseMatrix SolveTranspose(DenseMatrix rightHandSide, bool overwrite)
    {
      // Because A^T = A, solving the transposed system is the same as solving the ordinary one.
      return this.Solve(rightHandSide, overwrite);
    }

    /// <summary>
    /// Solve the system of linear algebraic equations A^T X = B.
    /// </summary>
    /// <param name="rightHandSide">B.</param>
    /// <param name="overwrite"><see langword="true"/> if the
    /// matrix B can be overwritten during the calculations.</param>
    /// <returns>X</returns>
    public override DenseVector SolveTranspose(DenseVector rightHandSide, bool overwrite)
    {
      return this.Solve(rightHandSide, overwrite);
    }

    /// <summary>
    /// Returns the determinant of the matrix.
    /// </summary>
    public override double GetDeterminant()
    {
      var decomposition = this.GetCholeskyDecomposition();
      if (decomposition.TryDecompose())
        return decomposition.GetDeterminant();
      else
        return this.ToDenseMatrix().GetDeterminant();
    }

    /// <summary>
    /// Returns the inverse of this matrix.
    /// </summary>
    /// <param name="overwrite"><c>true</c> if the inverse is allowed to overwrite the original matrix; otherwise, <c>false</c>.</param>
    /// <returns>The inverse of the matrix.</returns>
    /// <remarks>In calculations in which the inverse is used only once, e.g., when solving
    /// a system of linear equations, e.g. x = A<sup>-1</sup> b, it is overwriting the
    /// original matrix with the inverse (<c>overwrite == true</c>) will save memory.</remarks>
    public override Matrix GetInverse(bool overwrite)
    {
      var cholesky = this.GetCholeskyDecomposition(overwrite);
      if (cholesky.TryDecompose())
      {
        // The Cholesky decomposition owns its factor, so it may overwrite it with the inverse.
        return cholesky.GetInverse(true);
      }
      else
      {
        var lu = this.GetLUDecomposition(overwrite);
        var inverse = (DenseMatrix)lu.GetInverse(true);
        // The LU inverse is a full dense array. Only its lower triangle is used as the symmetric
        // result, and that array is shared rather than copied.
        return Matrix.CreateSymmetric(inverse.RowCount, inverse.StorageArray, MatrixTriangle.Lower);
      }
    }

    /// <summary>
    /// Returns a value indicating whether this matrix is singular (its determinant is zero).
    /// </summary>
    /// <returns>
    /// 	<c>true</c> if the matrix is singular; otherwise, <c>false</c>.
    /// </returns>
    public override bool IsSingular()
    {
      var decomposition = this.GetCholeskyDecomposition();
      if (decomposition.TryDecompose())
        return decomposition.IsSingular();
      else
        return this.ToDenseMatrix().IsSingular();
    }

    /// <summary>
    /// Estimates the condition number of the matrix.
    /// </summary>
    /// <returns>An estimate of the condition number of the matrix.</returns>
    /// <remarks>The caller may save themselves the extra check by calling <see cref="IsSingular"/> first.</remarks>
    public override double EstimateConditionNumber()
    {
      var decomposition = this.GetCholeskyDecomposition();
      if (decomposition.TryDecompose())
        return decomposition.EstimateConditionNumber();
      else
        return this.ToDenseMatrix().EstimateConditionNumber();
    }

    #endregion

    /// <summary>
    /// Gets the eigenvalues of the matrix.
    /// </summary>
    public DenseVector GetEigenvalues()
    {
      return this.GetEigenvalueDecomposition().RealEigenvalues.AsDenseVector();
    }

    #endregion

    #region IDoubleStorage Members

    double[] IDoubleStorage.StorageArray
    {
      get { return this.storage.Values; }
    }

    int IDoubleStorage.StorageOffset
    {
      get { return this.storage.Offset; }
    }

    int IDoubleStorage.StorageIncrement
    {
      get { return this.storage.LeadingDimension; }
    }

    #endregion

    #region ISerializable Members

    /// <summary>
    /// Populates a <see cref="T:System.Runtime.Serialization.SerializationInfo"/>
    /// with the data needed to serialize the target object.
    /// </summary>
    /// <param name="info">The <see cref="T:System.Runtime.Serialization.SerializationInfo"/> to populate with data.</param>
    /// <param name="context">The destination (see <see cref="T:System.Runtime.Serialization.StreamingContext"/>)
    /// for this serialization.</param>
    /// <exception cref="T:System.ArgumentNullException">
    /// 	<paramref name="info"/> is a null reference (Nothing in Visual Basic).
    /// </exception>
    /// <exception cref="T:System.Security.SecurityException">
    /// The caller does not have the required permission.
    /// </exception>
    [SecurityPermission(SecurityAction.LinkDemand, Flags = SecurityPermissionFlag.SerializationFormatter)]
    public override void GetObjectData(SerializationInfo info, StreamingContext context)
    {
      if (object.ReferenceEquals(info, null))
        throw new ArgumentNullException("info");

      // Save properties using base implementation
      base.GetObjectData(info, context);
      // ToArray expands the elements into a fresh array, so the deserialization constructor can
      // rebuild storage with leading dimension RowCount whatever the live view's offset and stride
      // were.
      var linearArray = this.ToArray();

      // Uplo and values must stay in step with the keys read by the serialization constructor.
      info.AddValue("uplo", (int)this.triangleMode);
      info.AddValue("values", linearArray, linearArray.GetType());
    }

    #endregion

    #region IPermutable Members

    /// <summary>
    /// Permutations act symmetrically on rows and columns, and each transposition goes through
    /// SwapRowsAndColumns.
    /// </summary>
    void IPermutable.Permute(Permutation permutation)
    {
      permutation.Apply(this);
    }

    void IPermutable.Swap(int index1, int index2)
    {
      SwapRowsAndColumns(index1, index2);
    }

    #endregion

    #region Proxy class for the debugger

    class DebuggerProxy
    {
      SymmetricMatrix symmetricMatrix;

      public DebuggerProxy(SymmetricMatrix symmetricMatrix)
      {
        this.symmetricMatrix = symmetricMatrix;
      }

      public RowCollection Rows
      {
        get { return symmetricMatrix.Rows; }
      }

      public ColumnCollection Columns
      {
        get { return symmetricMatrix.Columns; }
      }

      public MatrixTriangle UpLo
      {
        get { return symmetricMatrix.TriangleMode; }
      }
    }

    #endregion
  }
}
