using System;
using Extreme.Collections;
using Extreme.Mathematics.Implementation;

namespace Extreme.Mathematics.LinearAlgebra;

/// <summary>
/// Exposes an upper or lower triangular portion of a matrix storage array as a matrix.
/// </summary>
/// <remarks>
/// <para>
/// This matrix type provides a memory-efficient representation of an upper or
/// lower triangular matrix. The underlying storage array is the same as that used
/// by the associated general dense matrix type, but only the triangular portion of
/// the matrix is exposed to avoid duplication of information.
/// </para>
/// <note>
/// All matrix types in this library are mutable, so changes made to any member of
/// the storage array are reflected in the matrix. Care must be taken to avoid
/// inadvertent changes, especially when related matrices share the same underlying
/// storage.
/// </note>
/// </remarks>
[Serializable]
[System.Diagnostics.DebuggerTypeProxy(typeof(TriangularMatrix.DebugView))]
public sealed partial class TriangularMatrix : Matrix, ITriangularStorage, IDoubleStorage, System.Runtime.Serialization.ISerializable
{
	// Declare storage array and the triangular type.

    Array2D<double> storage;
    /// <summary>
    /// The storage order decides whether element (row, column) is read from storage[row, column] or
    /// storage[column, row]; a row-major view behaves as the opposite triangle of the same
    /// column-major array.
    /// </summary>
    internal MatrixElementOrder elementOrder;
    /// <summary>
    /// Upper means elements with row &gt; column read as zero; Lower means elements with column
    /// &gt; row read as zero.
    /// </summary>
    internal MatrixTriangle triangleMode;
    /// <summary>
    /// With a unit diagonal the stored diagonal values are ignored: reads return 1 and writes
    /// throw.
    /// </summary>
    internal MatrixDiagonal unitDiagonal;

	/// <summary>
	/// Initializes a new square triangular matrix instance.
	/// </summary>
	/// <param name="triangleMode">Matrix triangle (upper or lower trapezoidal).</param>
	/// <param name="rowCount">Number of rows and columns.</param>
	[Obsolete("Use the corresponding Matrix.CreateUpper/LowerTriangular() method instead.")]
    public TriangularMatrix(MatrixTriangle triangleMode, int rowCount)
		: this(triangleMode, rowCount, rowCount, MatrixDiagonal.NonUnitDiagonal)
    {
    }

	/// <summary>
	/// Initializes a new trapezoidal matrix instance.
	/// </summary>
	/// <param name="triangleMode">Matrix triangle (upper or lower trapezoidal).</param>
	/// <param name="rowCount">Number of rows.</param>
	/// <param name="columnCount">Number of columns.</param>
	[Obsolete("Use the corresponding Matrix.CreateUpper/LowerTriangular() method instead.")]
	public TriangularMatrix(MatrixTriangle triangleMode, int rowCount, int columnCount)
		: this(triangleMode, rowCount, columnCount, MatrixDiagonal.NonUnitDiagonal)
    {
    }

	/// <summary>
	/// Initializes a new trapezoidal matrix instance.
	/// </summary>
	/// <param name="triangleMode">Matrix triangle (upper or lower trapezoidal).</param>
	/// <param name="rowCount">Number of rows.</param>
	/// <param name="columnCount">Number of columns.</param>
	/// <param name="diagonal">Unit/non-unit diagonal mode.</param>
    [Obsolete("Use the corresponding Matrix.CreateUpper/LowerTriangular() method instead.")]
    public TriangularMatrix(MatrixTriangle triangleMode, int rowCount, int columnCount, MatrixDiagonal diagonal)
        : base(rowCount, columnCount)
    {
		// Fresh storage is always column-major with leading dimension equal to the row count.
		storage = new Array2D<double>(rowCount, columnCount);
		elementOrder = MatrixElementOrder.ColumnMajor;
        this.triangleMode = triangleMode;
        this.unitDiagonal = diagonal;
    }

	/// <summary>
	/// Initializes a new non-unit trapezoidal matrix instance
	/// using the specified values.
	/// </summary>
	/// <param name="triangleMode">Matrix triangle (upper or lower trapezoidal).</param>
	/// <param name="rowCount">Number of rows.</param>
	/// <param name="columnCount">Number of columns.</param>
	/// <param name="values">Matrix values.</param>
	/// <param name="order">Matrix element order mode.</param>
	[Obsolete("Use the corresponding Matrix.CreateUpper/LowerTriangular() method instead.")]
    public TriangularMatrix(MatrixTriangle triangleMode,
                            int rowCount, int columnCount, double[] values, MatrixElementOrder order)
        : this(triangleMode, rowCount, columnCount, values, MatrixDiagonal.NonUnitDiagonal, order, false)
    {
    }

	/// <summary>
	/// Initializes a new square, non-unit triangular matrix instance
	/// using the specified values.
	/// </summary>
	/// <param name="triangleMode">Matrix triangle (upper or lower trapezoidal).</param>
	/// <param name="rowCount">Number of rows.</param>
	/// <param name="values">Matrix values.</param>
	[Obsolete("Use the corresponding Matrix.CreateUpper/LowerTriangular() method instead.")]
    public TriangularMatrix(MatrixTriangle triangleMode, int rowCount, double[] values)
        : this(triangleMode, rowCount, rowCount, values, MatrixDiagonal.NonUnitDiagonal, MatrixElementOrder.ColumnMajor, false)
    {
    }

	/// <summary>
	/// Initializes a new rectangular upper or lower triangular matrix instance
	/// over the specified storage.
	/// </summary>
	/// <param name="triangleMode">Matrix triangle (upper or lower trapezoidal).</param>
	/// <param name="rowCount">Number of rows.</param>
	/// <param name="columnCount">Number of columns.</param>
	/// <param name="values">Storage array.</param>
	/// <param name="offset">Offset of the first element in the storage array.</param>
	/// <param name="increment">Leading dimension of the storage.</param>
	/// <param name="diagonal">Unit/non-unit diagonal mode.</param>
	/// <param name="order">Matrix element order mode.</param>
	/// <param name="noDataCloning">Indicates whether to not clone the data.</param>
    internal TriangularMatrix(MatrixTriangle triangleMode, int rowCount, int columnCount,
                              double[] values, int offset, int increment,
                              MatrixDiagonal diagonal, MatrixElementOrder order, bool noDataCloning)
        : base(rowCount, columnCount)
    {
		if (values is null)
			throw new ArgumentNullException(nameof(values));

		// The array is wrapped, not copied, until CloneData runs below; with noDataCloning set the
		// matrix shares and mutates the caller's array.
		this.storage = new Array2D<double>(values, offset, increment);
		this.elementOrder = order;
		this.triangleMode = triangleMode;
        this.unitDiagonal = diagonal;

		// Extraction methods pass true here so the result is a live view of the source matrix.
		if (!noDataCloning)
            CloneData();
    }

#region Deserialization constructor

	// Serialization

	private TriangularMatrix(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
        : base(info, context)
    {
        // Enums are stored as their integer values, so reordering MatrixTriangle or MatrixDiagonal
        // members would break previously serialized data.
        this.triangleMode = (MatrixTriangle)info.GetInt32("uplo");
        this.unitDiagonal = (MatrixDiagonal)info.GetInt32("diag");

        // GetObjectData writes values through ToArray, so a deserialized matrix is always
        // column-major with leading dimension RowCount, whatever order the original had.
        elementOrder = MatrixElementOrder.ColumnMajor;

        double[] values = (double[])info.GetValue("values", typeof(double[]));
        this.storage = new Array2D<double>(values, 0, RowCount);
    }

#endregion

#region Extraction

	/// <summary>
	/// Extracts the upper triangle of the specified matrix as a triangular matrix.
	/// </summary>
	/// <param name="matrix">Matrix for which to extract the upper triangle.</param>
	/// <returns></returns>
	public static TriangularMatrix ExtractUpperTriangle(DenseMatrix matrix)
	{
		// The result shares storage with the matrix, so writes to either are seen by both.
		return ExtractUpperTriangle(matrix, MatrixDiagonal.NonUnitDiagonal);
	}
	/// <summary>
	/// Extracts the upper triangle of the specified matrix as
	/// a triangular matrix.
	/// </summary>
	/// <param name="matrix">Matrix for which to extract the upper triangle.</param>
	/// <param name="unitDiagonal">Indicates whether the diagonal of the
	/// extracted matrix has unit entries.</param>
	/// <returns></returns>
	public static TriangularMatrix ExtractUpperTriangle(DenseMatrix matrix,
		MatrixDiagonal unitDiagonal)
	{
		if (matrix is null)
			throw new ArgumentNullException(nameof(matrix));

		// No cloning: the triangle is a view over the dense matrix's own array, offset and leading
		// dimension.
		TriangularMatrix result = new(MatrixTriangle.Upper,
			matrix.RowCount, matrix.ColumnCount,
			matrix.StorageArray, matrix.StorageOffset, matrix.StorageIncrement,
			unitDiagonal, matrix.elementOrder, true);

		return result;
	}
	/// <summary>
	/// Extracts the upper triangle of the specified matrix as
	/// a triangular matrix.
	/// </summary>
	/// <param name="matrix">Matrix for which to extract the upper triangle.</param>
	/// <param name="rowCount">Number of rows of the result matrix.</param>
	/// <param name="columnCount">Number of columns of the result matrix.</param>
	/// <param name="unitDiagonal">Indicates whether the diagonal of the
	/// extracted matrix has unit entries.</param>
	/// <returns></returns>
	public static TriangularMatrix ExtractUpperTriangle(DenseMatrix matrix,
		int rowCount, int columnCount, MatrixDiagonal unitDiagonal)
	{
		if (matrix is null)
			throw new ArgumentNullException(nameof(matrix));

		// Sizes may shrink but not grow, so the view stays within the source storage; zero is
		// accepted and gives an empty view.
		if (rowCount < 0 || rowCount > matrix.RowCount)
			throw new ArgumentOutOfRangeException(nameof(rowCount));

		if (columnCount < 0 || columnCount > matrix.ColumnCount)
			throw new ArgumentOutOfRangeException(nameof(columnCount));

		TriangularMatrix result = new(MatrixTriangle.Upper,
			rowCount, columnCount,
			matrix.StorageArray, matrix.StorageOffset, matrix.StorageIncrement,
			unitDiagonal, matrix.elementOrder, true);

		return result;
	}
	/// <summary>
	/// Extracts the upper triangle of the specified matrix as
	/// a triangular matrix.
	/// </summary>
	/// <param name="matrix">Matrix for which to extract the upper triangle.</param>
	/// <returns></returns>
	public static TriangularMatrix ExtractUpperTriangle(SymmetricMatrix matrix)
	{
		return ExtractUpperTriangle(matrix, MatrixDiagonal.NonUnitDiagonal);
	}
	/// <summary>
	/// Extracts the upper triangle of the specified matrix as
	/// a triangular matrix.
	/// </summary>
	/// <param name="matrix">Matrix for which to extract the upper triangle.</param>
	/// <param name="unitDiagonal">Indicates whether the diagonal of the
	/// extracted matrix has unit entries.</param>
	/// <returns></returns>
	public static TriangularMatrix ExtractUpperTriangle(SymmetricMatrix matrix,
		MatrixDiagonal unitDiagonal)
	{
		if (matrix is null)
			throw new ArgumentNullException(nameof(matrix));

		// A symmetric matrix's upper storage is read column-major; if it stores the lower
		// triangle, reading that array row-major presents the same values as the upper triangle.
		TriangularMatrix result = new(MatrixTriangle.Upper,
			matrix.RowCount, matrix.ColumnCount,
			matrix.Storage.Values, matrix.Storage.Offset, matrix.Storage.LeadingDimension,
			unitDiagonal,
			matrix.triangleMode == MatrixTriangle.Upper ? MatrixElementOrder.ColumnMajor
				: MatrixElementOrder.RowMajor,
			true);

		return result;
	}
	/// <summary>
	/// Extracts the lower triangle of the specified matrix as
	/// a triangular matrix.
	/// </summary>
	/// <param name="matrix">Matrix for which to extract the lower triangle.</param>
	/// <param name="rowCount">Number of rows of the result matrix.</param>
	/// <param name="columnCount">Number of columns of the result matrix.</param>
	/// <param name="unitDiagonal">Indicates whether the diagonal of the
	/// extracted matrix has unit entries.</param>
	/// <returns></returns>
	public static TriangularMatrix ExtractLowerTriangle(DenseMatrix matrix,
		int rowCount, int columnCount, MatrixDiagonal unitDiagonal)
	{
		if (matrix is null)
			throw new ArgumentNullException(nameof(matrix));

		if (rowCount < 0 || rowCount > matrix.RowCount)
			throw new ArgumentOutOfRangeException(nameof(rowCount));

		if (columnCount < 0 || columnCount > matrix.ColumnCount)
			throw new ArgumentOutOfRangeException(nameof(columnCount));

		TriangularMatrix result = new(MatrixTriangle.Lower,
			rowCount, columnCount,
			matrix.StorageArray, matrix.StorageOffset, matrix.StorageIncrement,
			unitDiagonal, matrix.elementOrder, true);

		return result;
	}
	/// <summary>
	/// Extracts the lower triangle of the specified matrix as
	/// a triangular matrix.
	/// </summary>
	/// <param name="matrix">Matrix for which to extract the lower triangle.</param>
	/// <param name="unitDiagonal">Indicates whether the diagonal of the
	/// extracted matrix has unit entries.</param>
	/// <returns></returns>
	public static TriangularMatrix ExtractLowerTriangle(DenseMatrix matrix,
		MatrixDiagonal unitDiagonal)
	{
		if (matrix is null)
			throw new ArgumentNullException(nameof(matrix));

		// Delegates with the full size, so the bounds checks in the four-argument overload always
		// pass here.
		return ExtractLowerTriangle(matrix, matrix.RowCount,
			matrix.ColumnCount, unitDiagonal);
	}
	/// <summary>
	/// Extracts the lower triangle of the specified matrix as
	/// a triangular matrix.
	/// </summary>
	/// <param name="matrix">Matrix for which to extract the lower triangle.</param>
	/// <returns></returns>
	public static TriangularMatrix ExtractLowerTriangle(DenseMatrix matrix)
	{
		if (matrix is null)
			throw new ArgumentNullException(nameof(matrix));

		return ExtractLowerTriangle(matrix, matrix.RowCount,
			matrix.ColumnCount, MatrixDiagonal.NonUnitDiagonal);
	}
	/// <summary>
	/// Extracts the lower triangle of the specified matrix as
	/// a triangular matrix.
	/// </summary>
	/// <param name="matrix">Matrix for which to extract the lower triangle.</param>
	/// <returns></returns>
	public static TriangularMatrix ExtractLowerTriangle(SymmetricMatrix matrix)
	{
		return ExtractLowerTriangle(matrix, MatrixDiagonal.NonUnitDiagonal);
	}
	/// <summary>
	/// Extracts the lower triangle of the specified matrix as
	/// a triangular matrix.
	/// </summary>
	/// <param name="matrix">Matrix for which to extract the lower triangle.</param>
	/// <param name="unitDiagonal">Indicates whether the diagonal of the
	/// extracted matrix has unit entries.</param>
	/// <returns></returns>
	public static TriangularMatrix ExtractLowerTriangle(SymmetricMatrix matrix,
		MatrixDiagonal unitDiagonal)
	{
		if (matrix is null)
			throw new ArgumentNullException(nameof(matrix));

		// Mirror of the upper case: lower storage is read directly, upper storage is read
		// row-major to expose its transpose.
		TriangularMatrix result = new(MatrixTriangle.Lower,
			matrix.RowCount, matrix.ColumnCount,
			matrix.Storage.Values, matrix.Storage.Offset, matrix.Storage.LeadingDimension,
			unitDiagonal, matrix.triangleMode == MatrixTriangle.Lower
				? MatrixElementOrder.ColumnMajor : MatrixElementOrder.RowMajor, true);

		return result;
	}

#endregion

#region Access

	/// <summary>
	/// Gets the storage order of the matrix elements.
	/// </summary>
	public override MatrixElementOrder ElementOrder
	{
		get {
			return elementOrder;
		}
	}

	/// <summary>
	/// Indicates whether an element is writable (modifiable).
	/// </summary>
	/// <param name="row">Row index of checked element.</param>
	/// <param name="column">Column index of checked element.</param>
	/// <returns></returns>
	public override bool IsElementWritable(int row, int column)
	{
		// Unlike GetValue and SetValue, this check rejects out-of-range indices explicitly.
		if (row < 0 || row >= RowCount)
			throw new ArgumentOutOfRangeException(nameof(row));

		if (column < 0 || column >= ColumnCount)
			throw new ArgumentOutOfRangeException(nameof(column));

		if (triangleMode == MatrixTriangle.Upper)
		{
		    if (row > column) return false;
		}
		else // Lower
		{
		    if (column > row) return false;
		}

		// Unit diagonal entries are implicit, so they are never writable even inside the triangle.
		if (row == column && unitDiagonal == MatrixDiagonal.UnitDiagonal)
		    return false;

		return true;
	}
	/// <summary>
	/// Gets the value of the matrix element in the specified row and column.
	/// </summary>
	/// <param name="row">Matrix row index.</param>
	/// <param name="column">Matrix column index.</param>
	/// <returns></returns>
	public override double GetValue(int row, int column)
	{
		// GetValue does no range check of its own; out-of-range indices inside the triangle go
		// straight to storage.
		if (triangleMode == MatrixTriangle.Upper)
		{
		    if (row > column) return 0;
		}
		else // Lower
		{
		    if (column > row) return 0;
		}

		if (row == column && unitDiagonal == MatrixDiagonal.UnitDiagonal)
		    return 1;

		// Row-major views address storage with swapped indices, so one array can serve a matrix
		// and its transpose.
		if (this.elementOrder == MatrixElementOrder.ColumnMajor)
			return storage[row, column];
		else
			return storage[column, row];
	}
	/// <summary>
	/// Sets the value of the matrix element in the specified row and column.
	/// </summary>
	/// <param name="value">Value to set matrix element to.</param>
	/// <param name="row">Matrix row index.</param>
	/// <param name="column">Matrix column index.</param>
	public override void SetValue(double value, int row, int column)
	{
		if (triangleMode == MatrixTriangle.Upper)
		{
		    // Writing a zero outside the triangle also throws, since those elements have no
		    // storage.
		    if (row > column) throw new ComponentReadOnlyException();
		}
		else // Lower
		{
		    if (column > row) throw new ComponentReadOnlyException();
		}

		if (row == column && unitDiagonal == MatrixDiagonal.UnitDiagonal)
			throw new ComponentReadOnlyException();

		if (elementOrder == MatrixElementOrder.ColumnMajor)
			storage[row, column] = (double)value;
		else
			storage[column, row] = (double)value;
	}

	/// <summary>
	/// Gets the triangle mode of the matrix.
	/// </summary>
	public MatrixTriangle TriangleMode
    {
        get {
            return triangleMode;
        }
    }
	/// <summary>
	/// Gets the diagonal mode of the matrix.
	/// </summary>
	public MatrixDiagonal DiagonalMode
    {
        get {
            return unitDiagonal;
        }
    }
	/// <summary>
	/// Gets a value indicating whether the matrix has unit
	/// diagonal.
	/// </summary>
	public override bool IsUnitDiagonal
    {
        get {
            return unitDiagonal == MatrixDiagonal.UnitDiagonal;
        }
    }
	/// <summary>
	/// Gets a value indicating whether the matrix is upper triangular.
	/// </summary>
	public override bool IsUpperTriangular
    {
        get {
            return triangleMode == MatrixTriangle.Upper;
        }
    }
	/// <summary>
	/// Gets a value indicating whether the matrix is lower triangular.
	/// </summary>
	public override bool IsLowerTriangular
    {
        get {
            return triangleMode == MatrixTriangle.Lower;
        }
    }

#endregion

#region Vector access

	/// <summary>
	/// Gets a value indicating whether the matrix can have sparse
	/// row and column representation, stride vectors or band vectors.
	/// </summary>
	public override bool IsSparse => false;

	/// <summary>
	/// Gets the specified diagonal of the matrix as a vector.
	/// </summary>
	/// <param name="index">Diagonal index: 0 indicates the main diagonal,
	/// a positive value a diagonal above the main and a negative
	/// value a diagonal below the main.</param>
	/// <param name="intent">Intended use of the returned vector:
	/// <list type="table">
	/// <listheader><description>Values</description><description>Meaning</description></listheader>
	/// <item><term>ReadOnly</term><description>The vector is only read from.</description></item>
	/// <item><term>ReadWrite</term><description>The vector is both read from and modified. </description></item>
	/// <item><term>WriteOnly</term><description>The vector is only modified.</description></item>
	/// </list>
	/// </param>
	/// <returns></returns>
	public override Vector GetDiagonal(int index, Intent intent)
	{
		// An empty matrix accepts any out-of-range index and returns an empty vector instead of
		// throwing.
		if (index <= -this.RowCount) // Index lies below the lowest diagonal
		{
			if (this.RowCount == 0)
				return Vector.Create(0);
			else
				throw new ArgumentOutOfRangeException(nameof(index));
		}

		if (index >= this.ColumnCount) // Index lies above the highest diagonal
		{
			if (this.ColumnCount == 0)
				return Vector.Create(0);
			else
				throw new ArgumentOutOfRangeException(nameof(index));
		}

		// The implicit diagonal is returned as a constant, so it cannot be written through.
		if (index == 0 && unitDiagonal == MatrixDiagonal.UnitDiagonal)
			return new ConstantVector(Math.Min(this.RowCount, this.ColumnCount), 1);

		// Diagonals on the zero side of the triangle are returned as constant zero vectors, never
		// backed by storage.
		if (triangleMode == MatrixTriangle.Upper && index < 0)
			return new ConstantVector(Math.Min(this.RowCount + index, this.ColumnCount), 0);

		if (triangleMode == MatrixTriangle.Lower && index > 0)
			return new ConstantVector(Math.Min(this.ColumnCount - index, this.RowCount), 0);

		// In row-major storage the matrix is the transpose of the stored array, so a superdiagonal
		// of the matrix is a subdiagonal of the array.
		if (elementOrder == MatrixElementOrder.RowMajor)
			index = -index;

		// Consecutive diagonal elements are 1 + leading dimension apart; e.g. with leading
		// dimension 5, diagonal 2 starts at offset + 10 and steps by 6.
		if (index > 0)
			return Vector.Create(Math.Min(this.RowCount, this.ColumnCount - index),
				storage.Values, storage.Offset + index * storage.LeadingDimension,
				1 + storage.LeadingDimension);
		else // index <= 0
			return Vector.Create(Math.Min(this.RowCount + index, this.ColumnCount),
				storage.Values, storage.Offset - index,
				1 + storage.LeadingDimension);
	}

#endregion

#region Multiplication

	// Treat special cases:
	//     dense vectors, row-major storage

	/// <summary>
	/// Adds the scaled product of the matrix and a vector to a scaled result vector.
	/// </summary>
	/// <param name="alpha">Scale factor for the product.</param>
	/// <param name="vector">Vector to multiply.</param>
	/// <param name="trans">Transpose operation on this matrix.</param>
	/// <param name="beta">Scale factor for the result vector.</param>
	/// <param name="resultVector">Vector that receives the result.</param>
	/// <returns></returns>
    public override DenseVector AddProductToVector(double alpha,
		Vector vector, TransposeOperation trans,
		double beta, DenseVector resultVector)
    {
		// Checks the dimensions before any work is done; resultVector is scaled
		// below, so it must not be the input vector.
		ThrowHelper.CheckProductDimensions(this, vector, trans, resultVector);
		if (object.ReferenceEquals(resultVector, null))
			resultVector = Vector.Create(trans.IsTransposed() ? ColumnCount : RowCount);

		DenseVector denseVector = vector as DenseVector;

		if (denseVector is null)
			return base.AddProductToVector(alpha, vector, trans, beta, resultVector);

		// Checked against the column count of the operation, so transposed products expect
		// RowCount elements.
		if ((trans == TransposeOperation.None || trans == TransposeOperation.Conjugate
			? this.ColumnCount : this.RowCount) != vector.Length)
			throw new DimensionMismatchException(DimensionType.Length, nameof(vector), DimensionType.Column);

		// Setting to zero rather than multiplying by 0 keeps any NaN or infinity in the old result
		// from surviving.
		if (beta == 0)
			resultVector.SetToZero();
		else
			resultVector.MultiplyInPlace(beta);

		// With alpha zero the product is skipped entirely; the result is only the scaled old
		// vector.
		if (alpha == 0)
			return resultVector;

		int rowCountA;
		int columnCountA;

		if (trans == TransposeOperation.None || trans == TransposeOperation.Conjugate)
		{
			rowCountA = this.RowCount;
			columnCountA = this.ColumnCount;
		}
		else
		{
			rowCountA = this.ColumnCount;
			columnCountA = this.RowCount;
		}

		MatrixTriangle triangleMode = this.triangleMode;

		// A row-major view is the transpose of its column-major storage, so the kernel is called
		// on the opposite triangle with the transpose flag toggled.
		if (elementOrder == MatrixElementOrder.RowMajor)
		{
			triangleMode = this.triangleMode == MatrixTriangle.Lower ?
				MatrixTriangle.Upper : MatrixTriangle.Lower;

			switch (trans)
			{
				case TransposeOperation.None:
				case TransposeOperation.Conjugate:
					trans = TransposeOperation.Transpose;
					break;
				default:
					trans = TransposeOperation.None;
					break;
			}
		}

		// Only the leading d-by-d square is truly triangular; any extra rows or columns form a
		// dense rectangle handled separately.
		int d = Math.Min(rowCountA, columnCountA);

		// The product is built in a scratch vector, so the input vector is never modified.
		DenseVector otherVector = Vector.Create(rowCountA);

		vector.GetSubvector(0, d - 1).CopyTo(otherVector);

		// This tests the matrix's own triangle, not the local one swapped for storage order; rows
		// below a lower triangle must be computed before the triangular multiply overwrites the
		// leading elements they depend on.
		if (this.triangleMode == MatrixTriangle.Lower && rowCountA > columnCountA)
			{
				Array2D<double> matrix = elementOrder == MatrixElementOrder.ColumnMajor ?
					this.storage.From(columnCountA, 0) : this.storage.From(0, columnCountA);

				// The elements below the triangle are the product of the
				// rectangular block with the leading elements of the vector.

				if (trans == TransposeOperation.None || trans == TransposeOperation.Conjugate)
				{
					// Beta 0 overwrites the tail of otherVector, which held no meaningful values
					// before.
					CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(trans,
					rowCountA - columnCountA, columnCountA,
					1d, matrix, otherVector.Storage,
					0d, otherVector.Storage.From(columnCountA));
				}
				else
				{
					CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(trans,
					columnCountA, rowCountA - columnCountA,
					1d, matrix, otherVector.Storage,
					0d, otherVector.Storage.From(columnCountA));
				}
			}

		// Set otherVector.Storage = A * otherVector.Storage.

		CoreImplementations.LinearAlgebra.TriangularMultiplyInPlace(
			triangleMode, trans, unitDiagonal, d,
			storage, otherVector.Storage);

		// Columns right of an upper triangle add their contribution;
		// rows below an upper triangle are zero, so we clean out the
		// result vector in those positions.

		if (this.triangleMode == MatrixTriangle.Upper)
		{
			// Columns right of an upper triangle multiply the trailing input elements, which are
			// read from the original dense vector because otherVector holds only the leading part.
			if (columnCountA > rowCountA)
			{
				Array2D<double> matrix;

				if (elementOrder == MatrixElementOrder.ColumnMajor)
					matrix = this.storage.From(0, rowCountA);
				else
					matrix = this.storage.From(rowCountA, 0);

				if (trans == TransposeOperation.None || trans == TransposeOperation.Conjugate)
				{
					CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(
						trans,
						rowCountA, columnCountA - rowCountA, 1d, matrix,
						denseVector.Storage.From(rowCountA),
						1d, otherVector.Storage);
				}
				else
				{
					CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(
						trans,
						columnCountA - rowCountA, rowCountA,
						1d, matrix, denseVector.Storage.From(rowCountA),
						1d, otherVector.Storage);
				}
			}
			else if (columnCountA < rowCountA)
			{
				// Rows below an upper triangle are zero, so their result entries are cleared.
				Vector resultPart = otherVector.GetSubvector(columnCountA, rowCountA - 1);
				resultPart.SetValue(0);
			}
		}

		// Applying alpha only here lets the kernels run with unit scaling.
		resultVector.AddScaledInPlace(alpha, otherVector);
		return resultVector;
    }

	/// <summary>
	/// Returns the transpose of the matrix, sharing the same storage.
	/// </summary>
	/// <returns></returns>
	public override Matrix Transpose()
	{
		// The transpose shares storage: swapping the triangle and the storage order reinterprets
		// the same array, so no data is copied and writes are seen by both.
		return new TriangularMatrix(
			triangleMode == MatrixTriangle.Upper ? MatrixTriangle.Lower : MatrixTriangle.Upper,
			ColumnCount, RowCount,
			storage.Values, storage.Offset, storage.LeadingDimension,
			unitDiagonal,
			elementOrder == MatrixElementOrder.ColumnMajor ? MatrixElementOrder.RowMajor : MatrixElementOrder.ColumnMajor,
			true);
	}

	/// <summary>
	/// Computes the specified norm of the matrix.
	/// </summary>
	/// <param name="norm">Norm to compute.</param>
	/// <returns></returns>
	protected override double NormInternal(MatrixNorm norm)
	{
		int rowCount = RowCount;
		int columnCount = ColumnCount;

		// A row-major view is the transpose of its storage, and the one-norm of a matrix equals
		// the infinity-norm of its transpose, so the two norms are swapped.
		if (elementOrder == MatrixElementOrder.RowMajor)
		{
			rowCount = ColumnCount;
			columnCount = RowCount;

			if (norm == MatrixNorm.OneNorm)
				norm = MatrixNorm.InfinityNorm;
			else if (norm == MatrixNorm.InfinityNorm)
				norm = MatrixNorm.OneNorm;
		}

		return CoreImplementations.LinearAlgebra.TriangularMatrixNorm(norm, ((ITriangularStorage)this).QF,
			unitDiagonal, rowCount, columnCount, storage);
	}


#region Vector extraction

	// Vector whose non-zero elements start at the fixed index, traversing
	// the storage across the leading dimension.
	private Vector GetTrailingStridedVector(int index,
		int start, int end, int stride, int dimension)
	{
		// The fixed index lies past the requested range, so every element in the range is zero.
		if (index > end)
			return new ConstantVector(dimension, 0);

		// The whole range lies inside the triangle; only the first element can fall on the unit
		// diagonal.
		if (index <= start)
		{
			if (unitDiagonal == MatrixDiagonal.UnitDiagonal &&
				index == start)
			{
				// A single unit-diagonal element is a constant 1 with no storage behind it.
				if (dimension == 1)
					return new ConstantVector(1, 1);
				else
					return new UnitBandVector(dimension, 0, dimension - 1,
						UnitPosition.Start,
						storage.Values, storage.Offset + index +
						storage.LeadingDimension * (1 + start),
						storage.LeadingDimension * stride, true);
			}

			return Vector.Create(dimension, storage.Values,
				storage.Offset + index +
				storage.LeadingDimension * start,
				storage.LeadingDimension * stride);
		}

		// Only part of the range is non-zero: elements before index - start are zero, so a band
		// vector starts there.
		int startIndex = index - start;
		int length = dimension - 1;
		int offset = storage.Offset + index * (1 + storage.LeadingDimension);
		int increment = storage.LeadingDimension * stride;

		// The diagonal element is implicit, so the stored data begins one step further along.
		if (unitDiagonal == MatrixDiagonal.UnitDiagonal)
		{
			offset += storage.LeadingDimension;
			return new UnitBandVector(dimension, startIndex, length,
				UnitPosition.Start, storage.Values, offset, increment, true);
		}
		else
		{
			return new BandVector(dimension, startIndex, length,
				storage.Values, offset, increment, true);
		}
	}
	// Vector whose non-zero elements end at the fixed index, traversing
	// the storage across the leading dimension.
	private Vector GetLeadingStridedVector(int index,
		int start, int end, int stride, int dimension)
	{
		// The fixed index lies before the requested range, so every element in the range is zero.
		if (index < start)
			return new ConstantVector(dimension, 0);

		// The whole range lies inside the triangle; only the last element can fall on the unit
		// diagonal.
		if (index >= end)
		{
			if (unitDiagonal == MatrixDiagonal.UnitDiagonal &&
				index == end)
			{
				if (dimension == 1)
					return new ConstantVector(1, 1);
				else
					return new UnitBandVector(dimension, 0, dimension - 1,
						UnitPosition.End,
						storage.Values, storage.Offset + index +
						start * storage.LeadingDimension,
						storage.LeadingDimension * stride, true);
			}

			return Vector.Create(dimension, storage.Values,
				storage.Offset + index +
				storage.LeadingDimension * start, storage.LeadingDimension * stride);
		}

		// Only the leading index - start + 1 elements are non-zero; the rest of the band vector
		// reads as zero.
		int startIndex = 0;
		int length = index - start;
		int offset = storage.Offset + index +
			storage.LeadingDimension * start;
		int increment = storage.LeadingDimension * stride;

		if (unitDiagonal == MatrixDiagonal.UnitDiagonal)
			return new UnitBandVector(dimension, startIndex, length,
				UnitPosition.End, storage.Values, offset, increment, true);
		else
			return new BandVector(dimension, startIndex, length,
				storage.Values, offset, increment, true);
	}
	// Vector whose non-zero elements start at the fixed index, traversing
	// the storage along the leading dimension.
	private Vector GetTrailingContiguousVector(int index,
		int start, int end, int stride, int dimension)
	{
		// Same as the strided case, but elements are adjacent in storage so the stride is used
		// directly.
		if (index > end)
			return new ConstantVector(dimension, 0);

		if (index <= start)
		{
			if (unitDiagonal == MatrixDiagonal.UnitDiagonal && index == start)
			{
				if (dimension == 1)
					return new ConstantVector(1, 1);
				else
					return new UnitBandVector(dimension, 0, dimension - 1,
						UnitPosition.Start, storage.Values,
						storage.Offset + (1 + start) + index * storage.LeadingDimension,
						stride, true);
			}
			else
				return Vector.Create(dimension, storage.Values, storage.Offset + start +
					index * storage.LeadingDimension, stride);
		}
		else
		{
			int startIndex = index - start;
			int length = dimension - 1;
			// Starts at the diagonal element, offset + index * (leading dimension + 1).
			int offset = storage.Offset + index * (1 + storage.LeadingDimension);
			int increment = stride;

			if (unitDiagonal == MatrixDiagonal.UnitDiagonal)
			{
				offset += increment;
				return new UnitBandVector(dimension, startIndex, length,
					UnitPosition.Start, storage.Values, offset, increment, true);
			}
			else
				return new BandVector(dimension, startIndex, length, storage.Values, offset, increment, true);
		}
	}
	// Vector whose non-zero elements end at the fixed index, traversing
	// the storage along the leading dimension.
	private Vector GetLeadingContiguousVector(int index,
		int start, int end, int stride, int dimension)
	{
		// Same as the strided case, but elements are adjacent in storage so the stride is used
		// directly.
		if (index < start)
			return new ConstantVector(dimension, 0);

		if (index >= end)
		{
			if (unitDiagonal == MatrixDiagonal.UnitDiagonal && index == end)
			{
				if (dimension == 1)
					return new ConstantVector(1, 1);
				else
					return new UnitBandVector(dimension, 0, dimension - 1,
						UnitPosition.End, storage.Values,
						storage.Offset + start + index * storage.LeadingDimension,
						stride, true);
			}
			else
				return Vector.Create(dimension, storage.Values, storage.Offset + start +
					index * storage.LeadingDimension, stride);
		}
		else
		{
			int startIndex = 0;
			int length = index - start;
			int offset = storage.Offset + start + index * storage.LeadingDimension;
			int increment = stride;

			if (unitDiagonal == MatrixDiagonal.UnitDiagonal)
				return new UnitBandVector(dimension, startIndex, length,
					UnitPosition.End, storage.Values, offset, increment, true);
			else
				return new BandVector(dimension, startIndex, length, storage.Values, offset, increment, true);
		}
	}

	/// <summary>
	/// Returns a view over storage where possible; zero regions come back as constant or band
	/// vectors.
	/// </summary>
	public override Vector GetRow(int row,
		int startColumn, int endColumn, int columnStride, Intent intent)
	{
		int resultDimension;

		// Make sure the row and column indices are valid.

		if (row < 0 || row >= this.RowCount)
			throw new ArgumentOutOfRangeException(nameof(row));

		if (startColumn < 0 || startColumn >= this.ColumnCount)
			throw new ArgumentOutOfRangeException(nameof(startColumn));

		if (endColumn < 0 || endColumn >= this.ColumnCount)
			throw new ArgumentOutOfRangeException(nameof(endColumn));

		// Calculate the dimension of the result vector, and, if necessary,
		// adjust the end index.

		if (columnStride == 1)
			resultDimension = 1 + (endColumn - startColumn);
		else
		{
			// For strides other than 1 the count is rounded down and the end index moved onto the
			// last element reached; e.g. start 0, end 7, stride 3 gives 2, which the
			// post-increment makes 3, with end moved to 6.
			resultDimension = Math.Abs(endColumn - startColumn) / columnStride;

			// Adjust end index.
			endColumn = startColumn + (columnStride * (resultDimension++));
		}

		// Depending on triangle mode and storage order
		// there are four different ways of retrieving the vector.

		if (triangleMode == MatrixTriangle.Upper)
		{
			// In an upper row, non-zeros start at the diagonal; column-major storage puts row
			// elements one leading dimension apart.
			if (elementOrder == MatrixElementOrder.ColumnMajor)
				return GetTrailingStridedVector(row, startColumn, endColumn,
					columnStride, resultDimension);
			else
				return GetTrailingContiguousVector(row, startColumn, endColumn,
					columnStride, resultDimension);
		}
		else //  triangleMode == MatrixTriangle.Lower
		{
			if (elementOrder == MatrixElementOrder.ColumnMajor)
				return GetLeadingStridedVector(row, startColumn, endColumn,
					columnStride, resultDimension);
			else
				return GetLeadingContiguousVector(row, startColumn, endColumn,
					columnStride, resultDimension);
		}
	}
	/// <summary>
	/// Columns mirror GetRow: an upper column's non-zeros end at the diagonal, a lower column's
	/// start there.
	/// </summary>
	public override Vector GetColumn(int column,
		int startRow, int endRow, int rowStride, Intent intent)
	{
		int resultDimension;

		// Make sure the row and column indices are valid.

		if (column < 0 || column >= this.ColumnCount)
			throw new ArgumentOutOfRangeException(nameof(column));

		if (startRow < 0 || startRow >= this.RowCount)
			throw new ArgumentOutOfRangeException(nameof(startRow));

		if (endRow < 0 || endRow >= this.RowCount)
			throw new ArgumentOutOfRangeException(nameof(endRow));

		// Calculate the dimension of the result vector, and if necessary,
		// adjust the end index.

		if (rowStride == 1)
			resultDimension = 1 + (endRow - startRow);
		else
		{
			resultDimension = Math.Abs(endRow - startRow) / rowStride;

			// Adjust end index.
			endRow = startRow + (rowStride * (resultDimension++));
		}

		// Depending on triangle mode and storage order
		// there are four different ways of retrieving the vector.

		if (triangleMode == MatrixTriangle.Upper)
		{
			if (elementOrder == MatrixElementOrder.ColumnMajor)
				return GetLeadingContiguousVector(column, startRow, endRow,
					rowStride, resultDimension);
			else
				return GetLeadingStridedVector(column, startRow, endRow,
					rowStride, resultDimension);
		}
		else //  triangleMode == MatrixTriangle.Lower
		{
			if (elementOrder == MatrixElementOrder.ColumnMajor)
				return GetTrailingContiguousVector(column, startRow, endRow,
					rowStride, resultDimension);
			else
				return GetTrailingStridedVector(column, startRow, endRow,
					rowStride, resultDimension);
		}
	}

#endregion

	/// <summary>
	/// Multiplies the matrix in place by a scalar. Zero elements are not modified.
	/// </summary>
	/// <param name="factor">Scalar to multiply by.</param>
	public override Matrix Multiply(double factor)
	{
		int i, d;

		// Multiplying by 1 returns at once, so it succeeds even for a unit diagonal.
		if (factor == 1)
			return this;

		// The implicit unit diagonal cannot be scaled, so any other factor throws.
		if (unitDiagonal == MatrixDiagonal.UnitDiagonal)
			throw new ComponentReadOnlyException();

		// Most efficient way to multiply is column-by-column, traversing
		// the column index range of non-zero elements.

		if ((elementOrder == MatrixElementOrder.ColumnMajor) ^ (triangleMode == MatrixTriangle.Upper))
		{
			for (int j = 0; j < Math.Min(RowCount, ColumnCount); j++)
			{
				CoreImplementations.LinearAlgebra.MultiplyInPlace(
					(elementOrder == MatrixElementOrder.ColumnMajor ? RowCount : ColumnCount) - j,
					factor, storage.ColumnFrom(j, j));
			}
		}
		else
		{
			// Otherwise storage column i has non-zeros in rows 0..i, capped at d for the columns
			// beyond the triangle.
			d = System.Math.Min(RowCount, ColumnCount);
			// Take care of the triangle.

			for (i = 0; i < d; i++)
				CoreImplementations.LinearAlgebra.MultiplyInPlace(i + 1, factor, storage.Column(i));

			// Take care of the remaining full-height part of the matrix.

			for (i = d; i < (elementOrder == MatrixElementOrder.ColumnMajor ? ColumnCount : RowCount); i++)
				CoreImplementations.LinearAlgebra.MultiplyInPlace(d, factor, storage.Column(i));
		}

		return this;
	}

#endregion
	
#region Matrix multiplication

	/// <summary>
	/// Multiplies the matrix by another matrix, transposes, and/or scalars. The specialized types of matrices
	/// are considered, in order to avoid redundant multiplication operations on zero-valued
	/// matrix elements.
	/// </summary>
	/// <param name="side">Side of <c>this</c> matrix.</param>
	/// <param name="transposeA">Transpose operation on this matrix to use.</param>
	/// <param name="transposeB">Transpose operation on <paramref name="matrix"/> to use.</param>
	/// <param name="matrix">Other matrix.</param>
	/// <returns></returns>
	/// <exception cref="ArgumentNullException"></exception>
	/// <exception cref="DimensionMismatchException"></exception>
	public override Matrix Multiply(MatrixOperationSide side,
		TransposeOperation transposeA, TransposeOperation transposeB, Matrix matrix)
	{
		// Tests for conditions where a more efficient implementation is
		// possible.

		if (matrix is null)
			throw new ArgumentNullException(nameof(matrix));

		// Products of two triangular matrices are handled by the base implementation.

		if (matrix is TriangularMatrix)
			return base.Multiply(side, transposeA, transposeB, matrix);

		// Let the other matrix compute the product unless it is symmetric.

		if (side == MatrixOperationSide.Left && !(matrix is SymmetricMatrix))
			return matrix.Multiply(MatrixOperationSide.Right, transposeB,
				transposeA, this);

		// Shapes after applying transposeA, before any adjustment for storage order.
		int rowCountA, columnCountA, columnCountB;

		if (transposeA == TransposeOperation.None || transposeA == TransposeOperation.Conjugate)
			rowCountA = this.RowCount;
		else
			rowCountA = this.ColumnCount;

		if (transposeA == TransposeOperation.None || transposeA == TransposeOperation.Conjugate)
			columnCountA = this.ColumnCount;
		else
			columnCountA = this.RowCount;

		if (transposeB == TransposeOperation.None || transposeB == TransposeOperation.Conjugate)
		{
			if (columnCountA != matrix.RowCount)
				throw new DimensionMismatchException();

			columnCountB = matrix.ColumnCount;
		}
		else
		{
			if (columnCountA != matrix.ColumnCount)
				throw new DimensionMismatchException();

			columnCountB = matrix.RowCount;
		}

		// Storage order is handled as in AddProductToVector: swap the triangle and toggle the
		// transpose flag.
		MatrixTriangle triangleMode = this.triangleMode;

		if (elementOrder == MatrixElementOrder.RowMajor)
		{
			triangleMode = this.triangleMode == MatrixTriangle.Lower ?
				MatrixTriangle.Upper : MatrixTriangle.Lower;

			switch (transposeA)
			{
				case TransposeOperation.None:
				case TransposeOperation.Conjugate:
					transposeA = TransposeOperation.Transpose;
					break;
				default:
					transposeA = TransposeOperation.None;
					break;
			}
		}

		// The result starts as a copy of the leading rows of the other matrix and is overwritten
		// in place by the triangular multiply.
		DenseMatrix result = Matrix.Create(rowCountA, columnCountB);
		DenseMatrix extraRowsMatrix = null;

		if (transposeB == TransposeOperation.None || transposeB == TransposeOperation.Conjugate)
		{
			matrix.GetSubmatrix(0, Math.Min(rowCountA, columnCountA) - 1, 0,
				columnCountB - 1).CopyTo(result);

			// The extra rows must be saved before the in-place multiply, since the result will no
			// longer hold them.
			if (this.triangleMode == MatrixTriangle.Upper && columnCountA > rowCountA)
			{
				// Save the rows that multiply the columns to the right
				// of the triangle.

				Matrix block = matrix.GetSubmatrix(rowCountA, columnCountA - 1,
					0, columnCountB - 1);

				extraRowsMatrix = block as DenseMatrix;

				if (extraRowsMatrix is null)
					extraRowsMatrix = block.ToDenseMatrix();
			}
		}
		else
		{
			matrix.GetSubmatrix(0, rowCountA - 1, 1, 0, columnCountB - 1, 1,
				TransposeOperation.Transpose).CopyTo(result);

			if (this.triangleMode == MatrixTriangle.Upper && columnCountA > rowCountA)
			{
				// Save the rows that multiply the columns to the right
				// of the triangle.

				Matrix block = matrix.GetSubmatrix(rowCountA, columnCountA - 1,
					1, 0, columnCountB - 1, 1, TransposeOperation.Transpose);

				extraRowsMatrix = block as DenseMatrix;

				if (extraRowsMatrix is null)
					extraRowsMatrix = block.ToDenseMatrix();
			}
		}

		int d = Math.Min(rowCountA, columnCountA);

		// Must run before the triangular multiply, which overwrites the leading rows it reads.
		if (this.triangleMode == MatrixTriangle.Lower && rowCountA > columnCountA)
		{
			// The rows below the triangle come from the rectangular block.

			Array2D<double> rectangle = elementOrder == MatrixElementOrder.ColumnMajor ?
				this.storage.From(columnCountA, 0) : this.storage.From(0, columnCountA);

			CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(
				transposeA, transposeB, rowCountA - columnCountA,
				columnCountB, columnCountA,
				1, rectangle, result.Storage, 0,
				result.Storage.From(columnCountA, 0));
		}

		DenseMatrix denseMatrix = matrix as DenseMatrix;

		if (!(denseMatrix is null))
		{
			// A row-major operand is treated as the transpose of its storage.
			if (denseMatrix.elementOrder == MatrixElementOrder.RowMajor)
			{
				switch (transposeB)
				{
					case TransposeOperation.None:
					case TransposeOperation.Conjugate:
						transposeB = TransposeOperation.Transpose;
						break;
					default:
						transposeB = TransposeOperation.None;
						break;
				}
			}
		}

		// The side is flipped, so this matrix is applied from the side the kernel expects.
		CoreImplementations.LinearAlgebra.TriangularMultiplyInPlace(
			side == MatrixOperationSide.Left ? MatrixOperationSide.Right : MatrixOperationSide.Left,
			triangleMode, transposeA, unitDiagonal,
			d, result.ColumnCount, 1, storage, result.Storage);

		// Columns right of an upper triangle add their contribution;
		// rows below an upper triangle are zero, so we clean out the
		// result in those positions.

		if (this.triangleMode == MatrixTriangle.Upper)
		{
			if (columnCountA > rowCountA)
			{
				Array2D<double> rectangle = elementOrder == MatrixElementOrder.ColumnMajor ?
					this.storage.From(0, d) : this.storage.From(d, 0);

				CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(
					transposeA, transposeB, rowCountA, columnCountB, columnCountA - rowCountA,
					1, rectangle, extraRowsMatrix.Storage, 1, result.Storage);
			}
			else if (columnCountA < rowCountA)
			{
				// Rows below an upper triangle are zero in the product.
				for (int i = columnCountA; i < rowCountA; i++)
					result.GetRow(i).SetValue(0);
			}
		}

		return result;
	}
	/// <summary>
	/// Multiplies a dense matrix by a triangular matrix, assuming the triangular matrix
	/// is on the right side.
	/// </summary>
	/// <param name="denseMatrix">Dense matrix, will not be overwritten.</param>
	/// <param name="triangularMatrix">Triangular matrix.</param>
	/// <returns></returns>
	/// <exception cref="ArgumentNullException"></exception>
	/// <exception cref="DimensionMismatchException"></exception>
	public static DenseMatrix Multiply(DenseMatrix denseMatrix, TriangularMatrix triangularMatrix)
	{
		// The parameter name passed differs from the actual parameter name.
		if (denseMatrix is null)
			throw new ArgumentNullException("DenseMatrix");

		if (triangularMatrix is null)
			throw new ArgumentNullException(nameof(triangularMatrix));

		// Copies the columns to be overwritten, so the input matrix is left unchanged.
		DenseMatrix result = denseMatrix.GetSubmatrix(0,
			denseMatrix.RowCount - 1, 0, triangularMatrix.ColumnCount - 1).ToDenseMatrix();

		MatrixTriangle triangleMode = triangularMatrix.triangleMode;
		TransposeOperation trans = TransposeOperation.None;

		if (triangularMatrix.elementOrder == MatrixElementOrder.RowMajor)
		{
			triangleMode = triangularMatrix.triangleMode == MatrixTriangle.Lower ?
				MatrixTriangle.Upper : MatrixTriangle.Lower;
			trans = TransposeOperation.Transpose;
		}

		CoreImplementations.LinearAlgebra.TriangularMultiplyInPlace(
			MatrixOperationSide.Right, triangleMode, trans, triangularMatrix.unitDiagonal,
			result.RowCount, result.ColumnCount, 1, triangularMatrix.storage, result.Storage);

		return result;
	}

#endregion

#region Decompositions

	/// <remarks>
	/// The result is not a true LU decomposition, but provides a representation of the
	/// matrix in the form <c>A = L * U</c>, where one of the factors is taken from the
	/// given triangular matrix and the other is diagonal.
	/// <para>
	/// The pivot permutations returned as part of the result are neutral for the given
	/// matrix.
	/// </para>
	/// </remarks>
	public override LUDecomposition GetLUDecomposition(bool overwriteMatrix)
	{
		int rowCount = RowCount;
		int columnCount = ColumnCount;

		Permutation rowPivot = new(rowCount);
		Permutation columnPivot = new(columnCount);
		Vector diagonal;
		Matrix L, U;

		// An upper triangle is taken as U with an identity L; when there are more rows than
		// columns only the leading square is kept.
		if (IsUpperTriangular)
		{
			diagonal = Vector.CreateConstant(Math.Min(rowCount, columnCount), 1.0);

			if (rowCount <= columnCount)
			{
				L = Matrix.CreateDiagonal(diagonal);
				// Without permission to overwrite, U is a copy of this matrix.
				U = overwriteMatrix ? this : Clone();
			}
			else
			{
				L = new DiagonalMatrix(rowCount, columnCount, diagonal);
				U = GetSubmatrix(0, columnCount - 1, 0, columnCount - 1);

				if (!overwriteMatrix)
					U = U.Clone();
			}
		}
		else if (IsUnitDiagonal)
		{
			diagonal = Vector.CreateConstant(Math.Min(rowCount, columnCount), 1.0);

			if (rowCount >= columnCount)
			{
				L = overwriteMatrix ? this : Clone();
				U = Matrix.CreateDiagonal(diagonal);
			}
			else
			{
				U = new DiagonalMatrix(rowCount, columnCount, diagonal);
				L = GetSubmatrix(0, columnCount - 1, 0, columnCount - 1);

				if (!overwriteMatrix)
					L = L.Clone();
			}
		}
		else
		{
			// A non-unit lower triangle is split as L with unit diagonal times a diagonal U,
			// dividing each column below the diagonal by its diagonal entry.
			TriangularMatrix triangularMatrix = this;

			if (!overwriteMatrix)
				triangularMatrix = (TriangularMatrix)Clone();

			diagonal = triangularMatrix.GetDiagonal();

			if (rowCount >= columnCount)
			{
				// Marking the diagonal as unit hides the stored values, which now live in U.
				triangularMatrix.unitDiagonal = MatrixDiagonal.UnitDiagonal;
				U = Matrix.CreateDiagonal(diagonal);
			}
			else
			{
				U = new DiagonalMatrix(rowCount, columnCount, diagonal);
				triangularMatrix = (TriangularMatrix)GetSubmatrix(0, columnCount - 1, 0,
					columnCount - 1);
			}

			int i;
			for (i = 0; i < diagonal.Length; i++)
			{
				double d = diagonal[i];

				// A zero pivot stops the scaling; the remaining columns are left unscaled.
				if (d == 0)
					break;

				triangularMatrix.GetColumn(i, i + 1, rowCount - 1).MultiplyInPlace(1 / d);
			}

			L = triangularMatrix;

			// If the loop stopped early the matrix is singular and a general dense LU is used
			// instead.
			if (i < diagonal.Length - 1)
			{
				// Singular matrix, use standard LU decomposition for any further information
				// the lower triangular matrix may contain.

				return ToDenseMatrix().GetLUDecomposition(overwriteMatrix: true);
			}
		}

		return LUDecomposition.Create(this, overwriteMatrix,
			rowPivot, L, U, columnPivot);
	}
	/// <remarks>
	/// The result is not a true QR decomposition, but provides a representation of the
	/// matrix in the form <c>A = Q * R</c>, where <c>R</c> is the given upper triangular
	/// matrix and <c>Q</c> is an identity matrix.
	/// <para>
	/// The pivot permutation returned as part of the result is neutral for
	/// the given matrix.
	/// </para>
	/// </remarks>
	public override QRDecomposition GetQRDecomposition(bool overwriteMatrix)
	{
		int rowCount = RowCount;
		int columnCount = ColumnCount;

		Matrix R = this;
		Permutation columnPivot = new(columnCount);

		// Only an upper triangle is already R; a lower one is factorized as a general dense
		// matrix.
		if (IsUpperTriangular)
		{
			if (!overwriteMatrix)
				R = R.Clone();

			return QRDecomposition.Create(this,
				overwriteMatrix, DiagonalMatrix.CreateIdentity(rowCount), R, columnPivot);
		}
		else
		{
			return ToDenseMatrix().GetQRDecomposition();
		}
	}

#endregion

#region Miscellaneous matrix operations

	/// <summary>
	/// Gets a value indicating whether the matrix is singular.
	/// </summary>
	public override bool IsSingular()
	{
		if (this.RowCount != this.ColumnCount)
			throw new MatrixNotSquareException();

		// We scan through the diagonal looking for a zero

		int index = storage.Offset;

		// A unit diagonal is never zero, so the stored diagonal values are only read otherwise.
		if (unitDiagonal == MatrixDiagonal.UnitDiagonal)
			return false;

		for (int i = 0; i < RowCount; i++)
		{
			if (storage.Values[index] == 0)
				return true;

			index += 1 + storage.LeadingDimension;
		}

		return false;
	}
	/// <summary>
	/// Gets the determinant of the matrix.
	/// </summary>
	/// <returns></returns>
	public override double GetDeterminant()
	{
		if (this.RowCount != this.ColumnCount)
			throw new MatrixNotSquareException();

		// A unit triangular matrix has determinant 1.
		if (unitDiagonal == MatrixDiagonal.UnitDiagonal)
			return 1;

		// The determinant of a triangular matrix is the product of its diagonal; the storage order
		// does not matter because the diagonal is the same either way.
		int diagonalIndex = storage.Offset;
		double result = storage.Values[storage.Offset];

		for (int i = 1; i < this.RowCount; i++)
		{
			diagonalIndex += storage.LeadingDimension + 1;
			result *= storage.Values[diagonalIndex];
		}

		return result;
	}
	/// <summary>
	/// Gets the inverse of the matrix.
	/// </summary>
	/// <param name="overwrite">Specifies whether to overwrite the original matrix
	/// (<c>true</c>) or allocate a new matrix (<c>false</c>).</param>
	public override Matrix GetInverse(bool overwrite)
	{
		// Sanity check

		if (this.RowCount != this.ColumnCount)
			throw new MatrixNotSquareException();

		// The shallow copy shares storage, so without cloning the inverse is written over this
		// matrix's data.
		TriangularMatrix mat = (TriangularMatrix)this.ShallowCopy();
		if (!overwrite)
			mat.CloneData();

		int info;
		// Passes the storage triangle, which accounts for row-major views, rather than the
		// matrix's own triangle.
		CoreImplementations.Decompositions.TriangularInvert(((ITriangularStorage)mat).QF,
			unitDiagonal, this.RowCount, mat.storage, out info);

		// A positive info reports a zero diagonal entry, meaning the matrix is singular.
		if (info > 0)
			throw new MatrixSingularException();

		return mat;
	}
	/// <summary>
	/// Estimates the condition number of the matrix.
	/// </summary>
	/// <returns></returns>
	/// <exception cref="MatrixNotSquareException"></exception>
	public override double EstimateConditionNumber()
	{
		if (this.RowCount != this.ColumnCount)
			throw new MatrixNotSquareException();

		int info;
		double result;
		// The triangle passed here is adjusted for row-major storage.
		CoreImplementations.Decompositions.TriangularEstimateCondition(MatrixNorm.OneNorm, ((ITriangularStorage)this).QF,
			unitDiagonal, RowCount, storage, out result, out info);

		// The kernel yields the reciprocal condition estimate, so this inverts it; a result of 0
		// gives infinity.
		return 1 / result;
	}

#endregion

	/// <summary>
	/// Clones (deep copy) the matrix data into newly allocated arrays.
	/// </summary>
	public override void CloneData()
	{
		CloneData(MatrixElementOrder.ColumnMajor);
	}
	/// <summary>
	/// Clones (deep copy) the matrix data into newly allocated arrays.
	/// </summary>
	/// <param name="elementOrder">Storage order to use for cloned data.</param>
	public void CloneData(MatrixElementOrder elementOrder)
	{
		// The destination layout follows the requested order: rows by columns for column-major,
		// columns by rows otherwise.
		Array2D<double> newStorage = elementOrder == MatrixElementOrder.ColumnMajor
			? new(RowCount, ColumnCount) : new(ColumnCount, RowCount);

		if (this.elementOrder == elementOrder)
		{
			// Same order: copy just the triangle; the elements outside it stay zero in the new
			// array.
			CoreImplementations.LinearAlgebra.Copy(((ITriangularStorage)this).QF,
				elementOrder == MatrixElementOrder.ColumnMajor ? RowCount : ColumnCount,
				elementOrder == MatrixElementOrder.ColumnMajor ? ColumnCount : RowCount,
				storage, newStorage);
		}
		else
		{
			if (this.elementOrder == MatrixElementOrder.ColumnMajor)
			{
				// Changing order transposes: column j of upper storage has j + 1 non-zeros, which
				// become row j of the new array.
				if (triangleMode == MatrixTriangle.Upper)
					for (int j = 0; j < ColumnCount; j++)
						CoreImplementations.LinearAlgebra.Copy(j + 1, storage.Column(j), newStorage.Row(j));
				else
					for (int j = 0; j < ColumnCount; j++)
						CoreImplementations.LinearAlgebra.Copy(RowCount - j, storage.ColumnFrom(j, j),
							newStorage.RowFrom(j, j));
			}
			else
			{
				if (triangleMode == MatrixTriangle.Upper)
					for (int i = 0; i < RowCount; i++)
						CoreImplementations.LinearAlgebra.Copy(i + 1, storage.Row(i), newStorage.Column(i));
				else
					for (int i = 0; i < RowCount; i++)
						CoreImplementations.LinearAlgebra.Copy(RowCount - i, storage.RowFrom(i, i),
							newStorage.ColumnFrom(i, i));
			}
		}

		// Swapping in new storage detaches this matrix from any views that shared the old array.
		storage = newStorage;
		this.elementOrder = elementOrder;
	}

#region Serialization

	/// <summary>
	/// Populates a <see cref="System.Runtime.Serialization.SerializationInfo"/> instance with the
	/// data needed to serialize the target object.
	/// </summary>
	/// <param name="info">SerializationInfo to populate with data.</param>
	/// <param name="context">Destination for this serialization.</param>
	[System.Security.Permissions.SecurityPermissionAttribute(System.Security.Permissions.SecurityAction.LinkDemand,
		SerializationFormatter = true)]
	public override void GetObjectData(System.Runtime.Serialization.SerializationInfo info,
		System.Runtime.Serialization.StreamingContext context)
	{
		if (info is null)
			throw new ArgumentNullException(nameof(info));

		base.GetObjectData(info, context);

		// Values are written as a full column-major array, which the deserialization constructor
		// expects with leading dimension RowCount.
		double[] values = this.ToArray();
		info.AddValue("uplo", (int)triangleMode);
		info.AddValue("diag", (int)unitDiagonal);
		info.AddValue("values", values, values.GetType());
	}

#endregion

#region Accessors

	/// <summary>
	/// Gets the storage array.
	/// </summary>
	internal Array2D<double> Storage
    {
        get {
            return storage;
        }
    }

#endregion

#region IDoubleStorage implementation

    /// <summary>
    /// Gets the array that holds the matrix data.
    /// </summary>
	double[] IDoubleStorage.StorageArray => storage.Values;

	/// <summary>
	/// Gets the offset of the first element in the data array.
	/// </summary>
	int IDoubleStorage.StorageOffset => storage.Offset;

	/// <summary>
	/// Gets the "distance" in the data array between successive matrix elements (leading dimension).
	/// </summary>
	int IDoubleStorage.StorageIncrement => storage.LeadingDimension;

#endregion

	/// <summary>
	/// The triangle as seen by the storage kernels: a row-major view swaps it.
	/// </summary>
	MatrixTriangle ITriangularStorage.QF
	{
		get
		{
			if (elementOrder == MatrixElementOrder.ColumnMajor)
				return triangleMode;
			else
				return triangleMode == MatrixTriangle.Lower ? MatrixTriangle.Upper : MatrixTriangle.Lower;
		}
	}
}
