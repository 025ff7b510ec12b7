using System;
using System.Collections.Generic;
using System.Linq;
using System.Diagnostics;
using System.Diagnostics.CodeAnalysis;
using System.Runtime.Serialization;
using System.Security.Permissions;

using Extreme;
using Extreme.Collections;
using Extreme.Mathematics.Implementation;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme.Mathematics.Generic.LinearAlgebra
{
	[Serializable]
	[DebuggerTypeProxy(typeof(BandMatrix<>.DebugView))]
	public sealed class BandMatrix<T> : Matrix<T>, ISerializable
	{
		private BandStorage<T> storage;
		private readonly int lowerBandwidth;
		private readonly int upperBandwidth;

		#region Constructors and Factory Methods

		/// <summary>
		/// Creates a new matrix with the specified number of rows and columns, and 
		/// the specified lower and upper bandwidths.
		/// </summary>
		/// <param name="rowCount">Number of rows in the created matrix.</param>
		/// <param name="columnCount">Number of columns in the created matrix.</param>
		/// <param name="lowerBandwidth">The lower bandwidth (the number of diagonals below the
		/// main diagonal) of the created matrix.</param>
		/// <param name="upperBandwidth">The upper bandwidth (the number of diagonals above the
		/// main diagonal) of the created matrix.</param>
		/// <exception cref="ArgumentOutOfRangeException"><para><paramref name="rowCount"/> and/or
		/// <paramref name="columnCount"/> is zero or negative.</para> --or-- <para><paramref name="lowerBandwidth"/> 
		/// and/or <paramref name="upperBandwidth"/> is not positive.</para></exception>
		[Obsolete("Use the corresponding Matrix<T>.CreateBanded() method instead.")]
		public BandMatrix(int rowCount, int columnCount, int lowerBandwidth, int upperBandwidth)
			: this(rowCount, columnCount, lowerBandwidth, upperBandwidth, false)
		{
		}

		/// <summary>
		/// Creates a new matrix with the specified number of rows and columns, and 
		/// the specified lower and upper bandwidths. Optionally, the storage is
		/// preallocated for LU decomposition.
		/// </summary>
		/// <param name="rowCount">Number of rows in the created matrix.</param>
		/// <param name="columnCount">Number of columns in the created matrix.</param>
		/// <param name="lowerBandwidth">The lower bandwidth (the number of diagonals below the
		/// main diagonal) of the created matrix.</param>
		/// <param name="upperBandwidth">The upper bandwidth (the number of diagonals above the
		/// main diagonal) of the created matrix.</param>
		/// <param name="allocateForLUDecomposition">Indicates that the storage should be
		/// preallocated for the LU decomposition.</param>
		/// <exception cref="ArgumentOutOfRangeException"><para><paramref name="rowCount"/> and/or
		/// <paramref name="columnCount"/> is zero or negative.</para> --or-- <para><paramref name="lowerBandwidth"/> 
		/// and/or <paramref name="upperBandwidth"/> is not positive.</para></exception>
		/// <exception cref="OutOfMemoryException"><para>Insufficient memory available for
		/// storing the matrix.</para></exception>
		[Obsolete("Use the corresponding Matrix<T>.CreateBanded() method instead.")]
		public BandMatrix(int rowCount, int columnCount, int lowerBandwidth, int upperBandwidth, bool allocateForLUDecomposition)
			: base(rowCount, columnCount, ArrayAttributes.Default | ArrayAttributes.Full)
		{
			// Clamps the bandwidths to what the dimensions allow. A 3 by 5 matrix asked for lower
			// bandwidth 10 keeps only 2 sub-diagonals, because row 2 is the last row.
			this.lowerBandwidth = Math.Min(rowCount - 1, lowerBandwidth);
			this.upperBandwidth = Math.Min(columnCount - 1, upperBandwidth);

			// The storage is sized from the clamped bandwidths, not the requested ones, so storage
			// and the reported bandwidths always agree.
			storage = new BandStorage<T>(columnCount, this.lowerBandwidth, this.upperBandwidth, allocateForLUDecomposition);

			// Derives triangularity from the clamped bandwidths: a lower bandwidth of 0 makes the
			// matrix upper triangular, and an upper bandwidth of 0 makes it lower triangular.
			Attributes = ArrayAttributes.Default | ComputeAttributes();
		}

		/// <summary>
		/// Creates a new triangular band matrix.
		/// </summary>
		/// <param name="triangleMode">Indicates if the values are stored in the upper
		/// or lower triangular part of the matrix.</param>
		/// <param name="rowCount">Number of rows in the created matrix.</param>
		/// <param name="columnCount">Number of columns in the created matrix.</param>
		/// <param name="bandwidth">The lower or upper bandwidth (the number of diagonals below the
		/// main diagonal for lower triangular matrices and above for upper triangular matrices).</param>
		/// <param name="diagonalMode">Indicates if the diagonal is stored or unit.</param>
		/// <exception cref="ArgumentOutOfRangeException"><para><paramref name="rowCount"/> and/or
		/// <paramref name="columnCount"/> is zero or negative.</para> --or-- <para><paramref name="triangleMode"/>
		/// is neither upper nor lower.</para></exception>
		[Obsolete("Use the corresponding Matrix<T>.CreateUpper/LowerBanded() method instead.")]
		public BandMatrix(MatrixTriangle triangleMode, int rowCount, int columnCount, int bandwidth, MatrixDiagonal diagonalMode)
			: base(rowCount, columnCount, ArrayAttributes.Default | ArrayAttributes.Full)
		{
			if (triangleMode == MatrixTriangle.Upper)
			{
				lowerBandwidth = 0;
				upperBandwidth = bandwidth;
			}
			else if (triangleMode == MatrixTriangle.Lower)
			{
				lowerBandwidth = bandwidth;
				upperBandwidth = 0;
			}
			else
				throw new ArgumentOutOfRangeException("triangleMode");

			this.storage = new BandStorage<T>(columnCount, lowerBandwidth, upperBandwidth, false);

			Attributes = ArrayAttributes.Create(triangleMode, diagonalMode, MatrixElementOrder.ColumnMajor);
		}

		internal BandMatrix(MatrixTriangle triangleMode, int rowCount, int columnCount, int bandwidth, MatrixDiagonal diagonalMode, Extreme.Collections.Array2D<T> values)
			: base(rowCount, columnCount, ArrayAttributes.Default | ArrayAttributes.Create(triangleMode, diagonalMode))
		{
			// Both bandwidth fields are set to the same value. The attributes chosen in the base
			// constructor record which triangle holds the values.
			lowerBandwidth = upperBandwidth = bandwidth;

			// The first argument is the storage row of the main diagonal. For an upper band it is
			// at row bandwidth, and for a lower band it is at row 0.
			if (triangleMode == MatrixTriangle.Upper)
				this.storage = new BandStorage<T>(bandwidth, values);
			else
				this.storage = new BandStorage<T>(0, values);
		}

		/// <summary>
		/// Creates a new square triangular band matrix.
		/// </summary>
		/// <param name="triangleMode">Indicates if the values are stored in the upper
		/// or lower triangular part of the matrix.</param>
		/// <param name="rowCount">Number of rows and columns in the created matrix.</param>
		/// <param name="bandwidth">The lower and upper bandwidth of the created matrix.</param>
		/// <param name="diagonalMode">Indicates if the diagonal is stored or unit.</param>
		/// <exception cref="ArgumentOutOfRangeException"><para><paramref name="rowCount"/>
		/// is zero or negative.</para> --or-- <para><paramref name="triangleMode"/>
		/// is neither upper nor lower.</para></exception>
		[Obsolete("Use the corresponding Matrix<T>.CreateUpper/LowerBanded() method instead.")]
		public BandMatrix(MatrixTriangle triangleMode, int rowCount, int bandwidth, MatrixDiagonal diagonalMode)
			: this(triangleMode, rowCount, rowCount, bandwidth, diagonalMode)
		{            
		}

		/// <summary>
		/// Creates a new symmetric band matrix.
		/// </summary>
		/// <param name="rowCount">Row and column dimension of the matrix.</param>
		/// <param name="bandwidth">Upper and lower bandwidth (number of diagonals).</param>
		/// <exception cref="ArgumentOutOfRangeException"><paramref name="rowCount"/> is zero
		/// or negative or <paramref name="bandwidth"/> is greater or equal to <paramref name="rowCount"/>.</exception>
		[Obsolete("Use the corresponding Matrix<T>.CreateSymmetricBanded() method instead.")]
		public BandMatrix(int rowCount, int bandwidth)
			: base(rowCount, rowCount, ArrayAttributes.Default | ArrayAttributes.Symmetric | ArrayAttributes.StoredInUpperTriangle)
		{
			// A symmetric matrix stores only the main diagonal and the upper bands, so its storage
			// has no lower part. Both reported bandwidths are still equal to bandwidth.
			storage = new BandStorage<T>(ColumnCount, 0, bandwidth, false);
			lowerBandwidth = upperBandwidth = bandwidth;
		}

		internal BandMatrix(int rows, int cols, int lowerBW, int upperBW, T[] values, int valuesOffset, int ld)
			: base(rows, cols, ArrayAttributes.Default | ArrayAttributes.Full)
		{
			lowerBandwidth = lowerBW;
			upperBandwidth = upperBW;

			// The values array is shared, not copied. Its column stride is ld and the main
			// diagonal sits at storage row upperBW.
			storage = new BandStorage<T>(upperBW, values, valuesOffset, ld);

			Attributes = ArrayAttributes.Default | ComputeAttributes();
		}


		internal BandMatrix(int rows, int cols, int lowerBW, int upperBW, Extreme.Collections.Array2D<T> s)
			: base(rows, cols, ArrayAttributes.Default | ArrayAttributes.Full)
		{
			lowerBandwidth = lowerBW;
			upperBandwidth = upperBW;
			// Shares the given two-dimensional storage directly, so changes through either matrix
			// are visible in the other.
			storage = new BandStorage<T>(upperBW, s);
			Attributes = ArrayAttributes.Default | ComputeAttributes();
		}

		private BandMatrix(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			int lowerB = info.GetInt32("kl");
			int upperB = info.GetInt32("ku");
			lowerBandwidth = lowerB;
			upperBandwidth = upperB;
			int offset = info.GetInt32("offset");
			int ld;
			// The leading dimension is not serialized and is rebuilt from the bandwidths.
			// Symmetric storage holds ku + 1 rows, and general storage holds kl + ku + 1 rows.
			// With kl = 1 and ku = 2 these are 3 and 4.
			if (Structure == MatrixStructure.Symmetric)
				ld = upperB + 1;
			else
				ld = upperB + lowerB + 1;

			// This reads back the array written by GetObjectData under the same key. The "offset",
			// "kl" and "ku" values must match the names used there.
			T[] values = (T[])info.GetValue("values", typeof(T[]));

			storage = new BandStorage<T>(upperB, values, offset, ld);
		}

		#endregion
		#region Private Members


		/// <summary>
		/// Picks the structure from the bandwidths alone, not from the element values. An upper
		/// bandwidth of 0 is only checked after a lower bandwidth of 0, so a purely diagonal band
		/// is classed as upper triangular.
		/// </summary>
		private ArrayAttributes ComputeAttributes()
		{
			if (LowerBandwidth == 0)
				return ArrayAttributes.Create(MatrixTriangle.Upper);
			if (UpperBandwidth == 0)
				return ArrayAttributes.Create(MatrixTriangle.Lower);
			return ArrayAttributes.Create(MatrixStructure.General);
		}

		#endregion
		#region Public Instance Methods


		/// <summary>
		/// First row that holds a stored element in this column. With upper bandwidth 2, column 5
		/// starts at row 3 and column 1 starts at row 0.
		/// </summary>
		private int RowIndex(int column)
		{
			return Math.Max(0, column - upperBandwidth);
		}

		/// <summary>
		/// One past the last stored row in this column, capped at RowCount. With lower bandwidth 1
		/// and 4 rows, column 3 ends before row 4.
		/// </summary>
		private int RowIndexPlusOne(int column)
		{
			return Math.Min(column + 1 + lowerBandwidth, RowCount);
		}

		/// <summary>
		/// Number of stored elements in the column. It is zero once the column lies entirely to the
		/// right of the band in a wide matrix.
		/// </summary>
		private int Length(int column)
		{
			return RowIndexPlusOne(column) - RowIndex(column);
		}

		/// <summary>
		/// Extracts the band from a matrix, producing a
		/// band matrix.
		/// </summary>
		/// <param name="matrix">The matrix from which to extract a given number of bands.</param>
		/// <param name="lowerBandwidth">The number of lower diagonals to extract.</param>
		/// <param name="upperBandwidth">The number of upper diagonals to extract.</param>
		/// <returns>A <see cref="BandMatrix&lt;T&gt;"/> containing
		/// the specified lower and upper diagonals of <paramref name="matrix" />.</returns>
		/// <exception cref="ArgumentNullException"><paramref name="matrix"/> is null.</exception>
		/// <exception cref="ArgumentOutOfRangeException"><para><paramref name="lowerBandwidth"/> or
		/// <paramref name="upperBandwidth"/> is negative.</para></exception>
		public static BandMatrix<T> Extract(Matrix<T> matrix, int lowerBandwidth, int upperBandwidth)
		{
			return Extract(matrix, lowerBandwidth, upperBandwidth, Intent.Writable);
		}

		/// <summary>
		/// Extracts the band from a matrix, producing a
		/// band matrix.
		/// </summary>
		/// <param name="matrix">The matrix from which to extract a given number of bands.</param>
		/// <param name="lowerBandwidth">The number of lower diagonals to extract.</param>
		/// <param name="upperBandwidth">The number of upper diagonals to extract.</param>
		/// <param name="intent">A value that indicates if a copy of some or all of
		/// the data in <paramref name="matrix" /> is necessary or can be avoided.</param>
		/// <returns>A <see cref="BandMatrix&lt;T&gt;"/> containing
		/// the specified lower and upper diagonals of <paramref name="matrix" />.</returns>
		/// <exception cref="ArgumentNullException"><paramref name="matrix"/> is null.</exception>
		/// <exception cref="ArgumentOutOfRangeException"><para><paramref name="lowerBandwidth"/> or
		/// <paramref name="upperBandwidth"/> is negative.</para></exception>
		public static BandMatrix<T> Extract(Matrix<T> matrix, int lowerBandwidth, int upperBandwidth, Intent intent)
		{
			if (ReferenceEquals(matrix, null))
				throw new ArgumentNullException("matrix");
			if (lowerBandwidth < 0)
				throw new ArgumentOutOfRangeException("lowerBandwidth");
			if (upperBandwidth < 0)
				throw new ArgumentOutOfRangeException("upperBandwidth");

			DenseMatrix<T> dm = matrix as DenseMatrix<T>;
			// Copies diagonal by diagonal whenever the source is not dense or a copy is requested.
			// Only the requested diagonals are filled, and all other elements of the result stay
			// zero.
			if (ReferenceEquals(dm, null) || intent == Intent.Copy)
			{
				BandMatrix<T> temp = Matrix<T>.CreateBanded(
				   matrix.RowCount, matrix.ColumnCount, lowerBandwidth, upperBandwidth);
				for (int i = 0; i <= upperBandwidth; i++)
					matrix.GetDiagonal(i).CopyTo(temp.GetDiagonal(i));
				for (int i = 1; i <= lowerBandwidth; i++)
					matrix.GetDiagonal(-i).CopyTo(temp.GetDiagonal(-i));
				return temp;
			}
			else
			{
				// we can pass dm.Storage because matrix is a dense matrix and 
				// in read-write mode.
				return new BandMatrix<T>(matrix.RowCount, matrix.ColumnCount,
					lowerBandwidth, upperBandwidth, dm.Storage);
			}
		}


		#region Extract from TriangularMatrix

		/// <summary>
		/// Creates a band matrix from a triangular matrix.
		/// </summary>
		/// <param name="matrix">The matrix from which to extract the triangular band.</param>
		/// <param name="triangleMode">The type of diagonal.</param>
		/// <param name="bandwidth">Number of bands to extract from the given matrix.</param>
		/// <param name="unitDiagonal">A value indicating if the diagonal of the created matrix
		/// consists of one's or an extracted diagonal bands.</param>
		/// <returns>A <see cref="BandMatrix{T}"/> that contains the given number of bands 
		/// of <paramref name="matrix"/> above (LowerTriangle) or below (UpperTriangle) the 
		/// main diagonal.</returns>
		/// <exception cref="ArgumentNullException"><paramref name="matrix"/> is null.</exception>
		/// <exception cref="ArgumentOutOfRangeException"><para><paramref name="bandwidth"/>
		/// is negative.</para></exception>
		public static BandMatrix<T> Extract(TriangularMatrix<T> matrix, MatrixTriangle triangleMode,
			int bandwidth, MatrixDiagonal unitDiagonal)
		{
			return Extract((Matrix<T>)matrix, triangleMode, bandwidth, unitDiagonal, Intent.Writable);
		}

		/// <summary>
		/// Creates a band matrix from a matrix.
		/// </summary>
		/// <param name="matrix">The matrix from which to extract the triangular band.</param>
		/// <param name="triangleMode">The type of diagonal.</param>
		/// <param name="bandwidth">Number of bands to extract from the given matrix.</param>
		/// <param name="unitDiagonal">A value indicating if the diagonal of the created matrix
		/// consists of one's or an extracted diagonal bands.</param>
		/// <param name="intent">A value that indicates if a copy of some or all of
		/// the data in <paramref name="matrix" /> is necessary or can be avoided.</param>
		/// <returns>A <see cref="BandMatrix{T}"/> that contains the given number of bands 
		/// of <paramref name="matrix" /> above (LowerTriangle) or below (UpperTriangle) the 
		/// main diagonal.</returns>
		/// <exception cref="ArgumentNullException"><paramref name="matrix"/> is null.</exception>
		/// <exception cref="ArgumentOutOfRangeException"><para><paramref name="bandwidth"/>
		/// is negative.</para></exception>
		public static BandMatrix<T> Extract(Matrix<T> matrix, MatrixTriangle triangleMode, int bandwidth,
			MatrixDiagonal unitDiagonal, Intent intent)
		{
			if (ReferenceEquals(matrix, null))
				throw new ArgumentNullException("matrix");
			if (bandwidth < 0)
				throw new ArgumentOutOfRangeException("bandwidth");

			TriangularMatrix<T> triSrc = matrix as TriangularMatrix<T>;

			// Storage can be shared only when the source is already triangular in the same
			// triangle and no copy is requested. In every other case the bands are copied.
			if (!ReferenceEquals(triSrc, null) && intent != Intent.Copy &&
				triSrc.TriangleMode == triangleMode)
			{
				return new BandMatrix<T>(matrix.RowCount, matrix.ColumnCount, bandwidth, bandwidth,
					triSrc.Storage);
			}
			else
			{
				BandMatrix<T> result;
				if (triangleMode == MatrixTriangle.Upper)
					result = Matrix<T>.CreateUpperBanded(
					   matrix.RowCount, matrix.ColumnCount, bandwidth, unitDiagonal);
				else
					result = Matrix<T>.CreateLowerBanded(
					   matrix.RowCount, matrix.ColumnCount, bandwidth, unitDiagonal);

				// With a unit diagonal the main diagonal is not stored, so copying starts one
				// diagonal away from it. Each source diagonal is then shifted toward the main
				// diagonal by one position in the result.
				int offset = unitDiagonal == MatrixDiagonal.UnitDiagonal ? 1 : 0;

				if (triangleMode == MatrixTriangle.Lower)
				{
					for (int i = offset; i <= bandwidth; i++)
						matrix.GetDiagonal(-i).CopyTo(result.GetDiagonal(offset - i));
				}
				else
				{
					for (int i = offset; i <= bandwidth; i++)
						matrix.GetDiagonal(i).CopyTo(result.GetDiagonal(i - offset));
				}


				return result;
			}
		}
		#endregion

		#region ExtractSymmetric

		/// <summary>
		/// Creates a symmetric band matrix that contains a 
		/// given number of bands from a given matrix.
		/// </summary>
		/// <param name="matrix">The matrix from which to extract the symmetric the band.</param>
		/// <param name="bandwidth">The number of main and off-diagonals to extract.</param>
		/// <param name="triangleMode">A value indicating if the upper or lower triangular
		/// part of the given matrix shall be used as the source of the symmetric 
		/// band matrix to create.</param>
		/// <returns>A <see cref="BandMatrix&lt;T&gt;"/> 
		/// containing the specified number of main and off-diagonals of <paramref name="matrix" />.</returns>
		/// <exception cref="ArgumentNullException"><paramref name="matrix"/> is null.</exception>
		/// <exception cref="ArgumentOutOfRangeException"><para><paramref name="bandwidth"/>
		/// is negative.</para></exception>
		public static BandMatrix<T> ExtractSymmetric(Matrix<T> matrix, int bandwidth, MatrixTriangle triangleMode)
		{
			return ExtractSymmetric(matrix, bandwidth, triangleMode, Intent.Writable);
		}

		/// <summary>
		/// Creates a symmetric band matrix that contains a 
		/// given number of bands from a given matrix.
		/// </summary>
		/// <param name="matrix">The matrix from which to extract the symmetric the band.</param>
		/// <param name="bandwidth">The number of main and off-diagonals to extract.</param>
		/// <param name="intent">A value that indicates if a copy of some or all of
		/// the data in <paramref name="matrix" /> is necessary or can be avoided.</param>
		/// <param name="triangleMode">A value indicating if the upper or lower triangular
		/// part of the given matrix shall be used as the source of the symmetric 
		/// band matrix to create.</param>
		/// <returns>A <see cref="BandMatrix&lt;T&gt;"/> 
		/// containing the specified number of main and off-diagonals of <paramref name="matrix" />.</returns>
		/// <exception cref="ArgumentNullException"><paramref name="matrix"/> is null.</exception>
		/// <exception cref="ArgumentOutOfRangeException"><para><paramref name="bandwidth"/>
		/// is negative.</para></exception>
		public static BandMatrix<T> ExtractSymmetric(Matrix<T> matrix, int bandwidth, MatrixTriangle triangleMode, Intent intent)
		{
			if (ReferenceEquals(matrix, null))
				throw new ArgumentNullException("matrix");
			if (bandwidth < 0)
				throw new ArgumentOutOfRangeException("bandwidth");

			TriangularMatrix<T> tm = matrix as TriangularMatrix<T>;
			// Builds a copy unless the source is triangular and may be shared. The copy reads only
			// the triangle named by triangleMode.
			if (ReferenceEquals(tm, null) || intent == Intent.Copy)
			{
				BandMatrix<T> temp = Matrix<T>.CreateSymmetricBanded(matrix.RowCount, bandwidth);
				if (triangleMode == MatrixTriangle.Lower)
				{
					for (int i = 0; i <= bandwidth; i++)
					{
						Vector<T> tv = temp.GetDiagonal(i);
						matrix.GetDiagonal(-i).GetSubvector(0, tv.Length - 1).CopyTo(tv);
					}
				}
				else
				{
					for (int i = 0; i <= bandwidth; i++)
					{
						Vector<T> tv = temp.GetDiagonal(i);
						matrix.GetDiagonal(i).GetSubvector(0, tv.Length - 1).CopyTo(tv);
					}
				}

				return temp;
			}
			else
			{
				// we can pass Storage because tm is a TriangularMatrix and 
				// in read-write mode.
				return new BandMatrix<T>(matrix.RowCount, matrix.ColumnCount,
				  bandwidth, bandwidth, tm.Storage);
			}
		}
		#endregion

		#endregion

		#region Matrix

		#region Properties

		/// <summary>
		/// Gets the upper bandwidth.
		/// </summary>
		/// <value>The number of diagonals above the main diagonal.</value>
		public int UpperBandwidth
		{
			get
			{
				return upperBandwidth;
			}
		}

		/// <summary>
		/// Gets the lower bandwidth.
		/// </summary>
		/// <value>The number of diagonals below the main diagonal.</value>
		public int LowerBandwidth
		{
			get
			{
				return lowerBandwidth;
			}
		}

		/// <summary>
		/// Gets the total bandwidth.
		/// </summary>
		/// <value>The total number of diagonals of the matrix.</value>
		public int TotalBandwidth
		{
			get
			{
				// Counts the main diagonal as well. A lower bandwidth of 1 and an upper bandwidth
				// of 2 give 4 diagonals.
				return LowerBandwidth + 1 + UpperBandwidth;
			}
		}

		// returns the larger of the lower and upper bandwidth
		private int Bandwidth
		{
			get
			{
				return Math.Max(lowerBandwidth, upperBandwidth);
			}
		}

		/// <summary>
		/// Gets a value indicating whether the matrix is symmetric,
		/// that is, equal to its transpose.
		/// </summary>
		/// <value>True if <see cref="Matrix{T}.RowCount"/> = <see cref="Matrix{T}.ColumnCount"/>
		/// and for all indices i and j, <span class="code">this[i, j] == this[j, i]</span>; false 
		/// otherwise.</value>
		public override bool IsSymmetrical
		{
			get
			{
				// A matrix flagged as symmetric is trusted without comparing its elements.
				if (Structure == MatrixStructure.Symmetric)
					return true;
				if (LowerBandwidth != UpperBandwidth)
					return false;
				if (RowCount != ColumnCount)
					return false;
				int upper = storage.Data.Offset + storage.UpperBandwidth * storage.Data.LeadingDimension;
				int lower = storage.Data.Offset + storage.UpperBandwidth + LowerBandwidth;
				T[] values = storage.Data.Values;
				for (int i = 1; i <= LowerBandwidth; i++)
				{
					int n = RowCount - i;
					for (int j = 0; j < n; j++)
					{
						if (!Operations<T>.EqualTo(values[upper + i], values[lower + i]))
							return false;
					}
				}

				return true;
			}
		}

		/// <summary>
		/// Gets a value indicating whether the matrix is sparse, 
		/// that is, stores only non-zero entries.
		/// </summary>
		/// <value>True if the matrix stores only non-zero entries; false otherwise.</value>
		public override bool IsSparse
		{
			get
			{
				return true;
			}
		}


		/// <summary>
		/// Gets a value indicating whether the matrix is upper triangular.
		/// </summary>
		/// <value>True if the matrix is upper triangular; false otherwise.</value>
		public override bool IsUpperTriangular
		{
			get
			{
				if (LowerBandwidth == 0)
					return true;
				for (int column = 0; column < ColumnCount; column++)
				{
					// Scans only the stored sub-diagonal entries, because elements outside the
					// band are zero by construction.
					for (int row = column + 1; row < Math.Min(column + LowerBandwidth + 1, RowCount); row++)
					{
						if (!Operations<T>.IsZero(GetValue(row, column)))
							return false;
					}
				}
				return true;
			}
		}

		/// <summary>
		/// Gets a value indicating whether the matrix is lower triangular.
		/// </summary>
		/// <value>True if the matrix is lower triangular; false otherwise.</value>
		public override bool IsLowerTriangular
		{
			get
			{
				if (storage.UpperBandwidth == 0)
					return true;
				for (int row = 0; row < RowCount; row++)
				{
					// Scans only the stored super-diagonal entries of each row, for the same
					// reason.
					for (int column = row + 1; column < Math.Min(row + storage.UpperBandwidth + 1, ColumnCount); column++)
					{
						if (!Operations<T>.IsZero(GetValue(row, column)))
							return false;
					}
				}
				return true;
			}
		}

		#endregion

		#region Methods



		#region ToGeneralBandMatrix

		/// <overloads>
		/// <summary>
		/// Creates a general band matrix with the diagonal, super-diagonal and sub-diagonal
		/// bands of this matrix.
		/// </summary>
		/// <returns>A band matrix that only contains the super-diagonal,
		/// diagonal and sub-diagonal bands of the current matrix.</returns>
		/// </overloads>
		public BandMatrix<T> ToGeneralBandMatrix()
		{
			return ToGeneralBandMatrix(false);
		}

		/// <summary>
		/// Creates a general band matrix with the diagonal, super-diagonal and sub-diagonal
		/// bands of this matrix.
		/// </summary>
		/// <param name="allocateForLUDecomposition">A value indicating that the memory used
		/// for the band matrix will allow storing LU decomposition factors.</param>
		/// <returns>A band matrix that only contains the super-diagonal,
		/// diagonal and sub-diagonal bands of the current matrix.</returns>
		public BandMatrix<T> ToGeneralBandMatrix(bool allocateForLUDecomposition)
		{
			// The upper bandwidth of the result, named rows because the symmetric pass below
			// writes the mirrored bands at storage rows after it.
			int rows = UpperBandwidth;

			BandMatrix<T> result = new BandMatrix<T>(RowCount, ColumnCount,
				LowerBandwidth, rows, allocateForLUDecomposition);

			Extreme.Collections.Array2D<T> sourceStorage = this.storage.Data;
			Extreme.Collections.Array2D<T> destStorage = result.storage.Data;

			ILinearAlgebraOperations<T> la = CoreImplementations<T>.LinearAlgebra;

			// Copies each stored band to the same storage row of the result. Band i is diagonal
			// UpperBandwidth - i, so i = 0 is the top super-diagonal.
			for (int i = 0; i < TotalBandwidth; i++)
			{
				int j = storage.UpperBandwidth - i;
				int count;
				// A super-diagonal starts at column j, so it holds fewer than ColumnCount
				// elements. A sub-diagonal starts at column 0.
				if (j > 0)
				{
					count = Math.Min(RowCount, ColumnCount - j);
					la.Copy(count,
						sourceStorage.RowFrom(i, j),
						destStorage.RowFrom(i, j)
					);
				}
				else
				{
					count = Math.Min(RowCount + j, ColumnCount);
					la.Copy(count, sourceStorage.Row(i), destStorage.Row(i));
				}
			}

			// if we have a symmetric matrix, we now need to complete the rows in the upper triangle
			if (Structure == MatrixStructure.Symmetric)
			{
				for (int i = 1; i <= LowerBandwidth; i++)
				{
					la.Copy(ColumnCount - i,
						sourceStorage.RowFrom(LowerBandwidth - i, i),
						destStorage.Row(rows + i)
					);
				}
			}

			return result;
		}
		#endregion

		#region GetRow

		private Vector<T> GetRowWise(int count, int row, int start, int end, Intent intent)
		{
			// Limits the row to the columns that the band actually stores. Requests entirely
			// outside that range return a vector of zeros without touching storage.
			int first = Math.Max(0, row - LowerBandwidth);
			int last = Math.Min(ColumnCount - 1, row + storage.UpperBandwidth);
			if (end < first || start > last)
				return new ConstantVector<T>(count, Operations<T>.Zero);

			// A positive leading value means the requested range starts before the band, so the
			// returned vector pads that many zeros at the front. A positive trailing value pads
			// zeros at the end.
			int leading = first - start;
			int trailing = end - last;
			ArraySlice<T> slice;
			if (leading > 0)
			{
				slice = storage.RowSlice(row, first);
				trailing = Math.Max(trailing, 0);
				return new BandVector<T>(count, leading, count - trailing - 1,
					slice.Values, slice.Offset, slice.Stride, true);
			}

			slice = storage.RowSlice(row, start);
			if (trailing > 0)
				return new BandVector<T>(count, 0, count - trailing - 1,
					slice.Values, slice.Offset, slice.Stride, true);
			return Vector<T>.Create(count - start, slice);
		}

		private Vector<T> GetColumnWise(int count, int column, int start, int end, Intent intent)
		{
			int first = RowIndex(column);
			int last = RowIndexPlusOne(column) - 1;
			if (end < first || start > last)
				return new ConstantVector<T>(count, Operations<T>.Zero);

			int leading = first - start;
			int trailing = Math.Max(end - last, 0);
			ArraySlice<T> slice;
			if (leading > 0)
			{
				slice = storage.ColumnSlice(first, column);
				return new BandVector<T>(count, leading, count - trailing - 1,
					slice.Values, slice.Offset, slice.Stride, true);
			}

			slice = storage.ColumnSlice(start, column);
			if (trailing > 0)
				return new BandVector<T>(count, 0, count - start - trailing - 1,
					slice.Values, slice.Offset, slice.Stride, true);
			return Vector<T>.Create(count - start, slice);
		}

		/// <overloads>
		/// <summary>
		/// Gets the specified row, starting at the specified column or zero, if the
		/// column is outside the matrix bands.
		/// </summary>
		/// <param name="row">The index of the row to retrieve.</param>
		/// <param name="startColumn">The column at which to start copying; zero otherwise.</param>
		/// <param name="endColumn">The last column to copy.</param>
		/// <param name="columnStride">The stride when copying the vector elements.</param>
		/// <returns>A <see cref="Vector&lt;T&gt;"/> that contains
		/// <paramref name="row"/> where the index <span class="code">i = column - startColumn</span>, 
		/// <span class="code">i</span> from zero to [(<paramref name="endColumn" /> - 
		/// <paramref name="startColumn" /> + 1) / <paramref name="columnStride" />]
		/// is zero if the element lies outside the bands.</returns>
		/// <exception cref="ArgumentOutOfRangeException"><para><paramref name="row"/> is 
		/// negative or equal to or greater than <see cref="Matrix.RowCount" />.</para> --or-- 
		/// <para><paramref name="startColumn"/> and/or <paramref name="endColumn" /> 
		/// is negative or equal to or greater than <see cref="Matrix.ColumnCount" />.</para> </exception>
		/// </overloads>
		public override Vector<T> GetRow(int row, int startColumn, int endColumn, int columnStride, Intent intent)
		{
			int count;
			if (row < 0 || row >= RowCount)
				throw new ArgumentOutOfRangeException("row");
			if (startColumn < 0 || startColumn >= ColumnCount)
				throw new ArgumentOutOfRangeException("startColumn");
			if (endColumn < 0 || endColumn >= ColumnCount)
				throw new ArgumentOutOfRangeException("endColumn");
			if (columnStride == 1)
			{
				count = 1 + Math.Abs(endColumn - startColumn);
			}
			else
			{
				// For a stride other than 1, endColumn is moved back to the last column actually
				// reached. A start of 0, an end of 7 and a stride of 3 give a count of 3 and an
				// end of 6.
				count = Math.Abs(endColumn - startColumn) / columnStride;
				endColumn = startColumn + count++ * columnStride;
			}

			// are we outside of the bands?
			if (startColumn > row + storage.UpperBandwidth)
				return new ConstantVector<T>(count, Operations<T>.Zero);
			if (endColumn < row - LowerBandwidth)
				return new ConstantVector<T>(count, Operations<T>.Zero);

			// Symmetric and unit-diagonal matrices hold elements that are not physically stored,
			// and strided access is not handled here. These cases fall back to element-wise access
			// in the base class.
			if (IsSymmetrical || IsUnitDiagonal || columnStride != 1)
			{
				// get row from base
				return base.GetRow(row, startColumn, endColumn, columnStride, intent);
			}

			// In row-major order the roles of rows and columns are swapped, so the column-wise
			// helper serves row requests.
			if (ElementOrder == MatrixElementOrder.RowMajor)
				return GetColumnWise(count, row, startColumn, endColumn, intent);
			else
				return GetRowWise(count, row, startColumn, endColumn, intent);
		}

		/// <summary>
		/// Gets the specified column, starting at the specified row or zero, if the
		/// row is outside the matrix bands.
		/// </summary>
		/// <param name="column">The index of the column to retrieve.</param>
		/// <param name="startRow">The row at which to start copying; zero otherwise.</param>
		/// <param name="endRow">The last row to copy.</param>
		/// <param name="rowStride">The stride when copying the vector elements.</param>
		/// <param name="intent">A value that indicates if a copy of some or all of
		/// the data is necessary or can be avoided.</param>
		/// <returns>A <see cref="Vector&lt;T&gt;"/> that contains
		/// <paramref name="column"/> where the index <span class="code">i = column - startRow</span>, 
		/// <span class="code">i</span> from zero to [(<paramref name="endRow" /> - 
		/// <paramref name="startRow" /> + 1) / <paramref name="rowStride" />]
		/// is zero if the element lies outside the bands.</returns>
		/// <exception cref="ArgumentOutOfRangeException"><para><paramref name="column"/> is 
		/// negative or equal to or greater than <see cref="Matrix.ColumnCount" />.</para> --or-- 
		/// <para><paramref name="startRow"/> and/or <paramref name="endRow" /> 
		/// is negative or equal to or greater than <see cref="Matrix.RowCount" />.</para> </exception>
		public override Vector<T> GetColumn(int column, int startRow, int endRow, int rowStride, Intent intent)
		{
			int count;
			if (column < 0 || column >= ColumnCount)
				throw new ArgumentOutOfRangeException("column");
			if (startRow < 0 || startRow >= RowCount)
				throw new ArgumentOutOfRangeException("startRow");
			if (endRow < 0 || endRow >= RowCount)
				throw new ArgumentOutOfRangeException("endRow");
			if (rowStride == 1)
			{
				count = 1 + Math.Abs(endRow - startRow);
			}
			else
			{
				count = Math.Abs(endRow - startRow) / rowStride;
				// Same stride adjustment as in GetRow: endRow becomes the last row actually
				// reached.
				endRow = startRow + count++ * rowStride;
			}

			// are we outside of the bands?
			if (startRow > column + LowerBandwidth)
				return new ConstantVector<T>(count, Operations<T>.Zero);
			if (endRow < column - storage.UpperBandwidth)
				return new ConstantVector<T>(count, Operations<T>.Zero);

			// Same fallback as in GetRow, for implied elements or a stride other than 1.
			if (IsSymmetrical || IsUnitDiagonal || rowStride != 1)
			{
				// get column from base
				return base.GetColumn(column, startRow, endRow, rowStride, intent);
			}

			if (ElementOrder == MatrixElementOrder.RowMajor)
				return GetRowWise(count, column, startRow, endRow, intent);
			else
				return GetColumnWise(count, column, startRow, endRow, intent);
		}

		#endregion

		#region Element Access

		/// <summary>
		/// Gets the value of the matrix element in row <paramref name="row"/> and
		/// column <paramref name="column"/>.
		/// </summary>
		/// <param name="row">The row index.</param>
		/// <param name="column">The column index.</param>
		/// <returns>A <span class="typeparam">T</span> that contains the value of the matrix element
		/// in row <paramref name="row"/> and column <paramref name="column"/>.</returns>
		/// <exception cref="ArgumentOutOfRangeException"><paramref name="row"/> is less than zero or
		/// greater than or equal to the number of rows in the matrix, or <paramref name="column"/> is
		/// less than zero or greater than or equal to the number of columns in the matrix.</exception>
		public override T GetValue(int row, int column)
		{
			// A symmetric matrix keeps only its upper triangle, so a lower-triangle request is
			// mirrored to (column, row) before the band index is computed.
			if (Structure == MatrixStructure.Symmetric && row > column)
			{
				int temp = row;
				row = column;
				column = temp;
			}

			// Maps (row, column) to band storage, where each matrix column keeps its column and
			// each diagonal d = column - row becomes storage row UpperBandwidth - d. With an upper
			// bandwidth of 2, element (1, 3) goes to storage row 0, (2, 2) to row 2 and (3, 1) to
			// row 4. Any storage row outside 0..TotalBandwidth-1 lies outside the band and reads
			// as zero.
			row = row - column + storage.UpperBandwidth;
			if (row < 0 || row >= TotalBandwidth)
				return Operations<T>.Zero;

			// The unit diagonal is implied rather than stored, so one is returned without reading
			// the storage row.
			if (Attributes.IsUnitDiagonal && row == storage.UpperBandwidth)
				return Operations<T>.One;

			return storage.Data[row, column];
		}

		/// <inheritdoc />
		public override void SetValue(T value, int row, int column)
		{
			// The same mirroring as in GetValue, so writing (i, j) or (j, i) of a symmetric matrix
			// updates the one stored element.
			if (Structure == MatrixStructure.Symmetric && row > column)
			{
				int temp = row;
				row = column;
				column = temp;
			}
			// Uses the same band mapping as GetValue. Positions outside the band have no storage,
			// so writing them throws instead of being ignored.
			row = row - column + storage.UpperBandwidth;
			if (row < 0 || row >= TotalBandwidth)
				throw new ComponentReadOnlyException();
			// On a unit-diagonal matrix the diagonal is implied to be one and is not backed by
			// storage, so it cannot be written.
			if (Attributes.IsUnitDiagonal && row == storage.UpperBandwidth)
				throw new ComponentReadOnlyException();
			storage.Data.Values[storage.Data.GetIndex(row, column)] = value;
		}
		#endregion

		#region Store

		/// <inheritdoc />
		public override void CloneData()
		{
			// Replaces shared storage with a private copy, so later writes no longer affect
			// matrices that shared the data.
			storage = storage.Clone();
		}

		#endregion

		#region MultiplyAsLeft


		/// <inheritdoc />
		protected override Vector<T> MultiplyAsLeftCore(TransposeOperation transpose, Vector<T> right, Vector<T> result)
		{
			ThrowHelper.CheckProductDimensions(this, right, transpose, result);

			// Keeps only the transpose bits that are meaningful for T. The conjugate flag is
			// dropped for real types.
			transpose = transpose & Operations<T>.TransposeMask;

			// depending on structure call appropriate BLAS function
			DenseVector<T> output;
			int length;
			DenseVector<T> denseRight;
			// A square triangular band matrix is multiplied in place on a copy of the right
			// vector. This handles both stored and unit diagonals.
			if ((Structure == MatrixStructure.UpperTriangular || Structure == MatrixStructure.LowerTriangular) &&
				 RowCount == ColumnCount)
			{
				result = right.CopyToOrClone(result, CloningMethod.AllElementsWritable);
				output = result.AsDenseVector();

				CoreImplementations<T>.LinearAlgebra.BandTriangularMultiplyInPlace(
					Attributes.StorageTriangle,
					 transpose, MatrixDiagonal, RowCount, TotalBandwidth - 1, storage.Data,
					 output.Storage);

				return output.CopyTo(result);
			}
			else
			{
				length = (transpose & TransposeOperation.Transpose) == 0 ? RowCount : ColumnCount;

				denseRight = right.AsDenseVector();
				output = result as DenseVector<T>;
				if (!(result is DenseVector<T>))
				{
					output = Vector<T>.Create(length);
				}

				// The band multiply reads right while writing output, so aliased vectors are
				// separated first.
				if (ReferenceEquals(denseRight, output))
					denseRight = denseRight.ToDenseVector();

				if (Structure == MatrixStructure.General || Structure == MatrixStructure.UpperTriangular
					|| Structure == MatrixStructure.LowerTriangular)
				{
					CoreImplementations<T>.LinearAlgebra.BandMultiplyAndAddInPlace(
						transpose, RowCount, ColumnCount, LowerBandwidth, storage.UpperBandwidth, Operations<T>.One,
						storage.Data, denseRight.Storage, Operations<T>.Zero, output.Storage);
				}
				else if (Structure == MatrixStructure.Symmetric)
				{
					CoreImplementations<T>.LinearAlgebra.BandSymmetricMultiplyAndAddInPlace(
						 Attributes.StorageTriangle,
						 RowCount, LowerBandwidth, Operations<T>.One, storage.Data,
						denseRight.Storage, Operations<T>.Zero, output.Storage);

				}

				return output.CopyTo(result);

			}
		}


		/// <inheritdoc />
		protected internal override Vector<T> MultiplyAndAddAsLeftFactorCore(T leftFactor, Vector<T> left, T productFactor,
			TransposeOperation transpose, Vector<T> rightFactor, Vector<T> result)
		{
			ThrowHelper.CheckProductDimensions(this, rightFactor, transpose, result);

			// lhs is zero: return leftFactor * left
			if (Operations<T>.IsZero(productFactor))
			{
				if (!Operations<T>.IsZero(leftFactor))
					return Vector<T>.MultiplyInto(leftFactor, left, result);
				else
					return ReferenceEquals(result, null) ? Vector<T>.CreateConstant(left.Length, Operations<T>.Zero) : result.SetToZero();
			}

			DenseVector<T> denseRight = rightFactor.AsDenseVector();

			DenseVector<T> denseResult = result as DenseVector<T>;
			if (ReferenceEquals(denseResult, null))
			{
				denseResult = left.AsDenseVector();
			}
			else
			{
				Vector<T> temp = left.CopyTo(denseResult);
			}

			// multiply appropriately with BLAS
			if (Structure == MatrixStructure.General || ((Structure == MatrixStructure.UpperTriangular || Structure == MatrixStructure.LowerTriangular) && RowCount != ColumnCount))
			{
				CoreImplementations<T>.LinearAlgebra.BandMultiplyAndAddInPlace(transpose, RowCount, ColumnCount,
						LowerBandwidth, storage.UpperBandwidth, productFactor, storage.Data,
						denseRight.Storage, leftFactor, denseResult.Storage);
			}
			else if (Structure == MatrixStructure.UpperTriangular || Structure == MatrixStructure.LowerTriangular)
			{
				if (Operations<T>.IsZero(leftFactor))
				{
					Vector<T> temp = rightFactor.CopyTo(denseResult);
					denseRight = denseResult;
				}
				else
					result.MultiplyInPlace(leftFactor);

				// The in-place triangular multiply overwrites its input, so the caller's
				// rightFactor is copied first if it would otherwise be overwritten.
				if (ReferenceEquals(denseRight, rightFactor))
					denseRight = rightFactor.ToDenseVector();

				CoreImplementations<T>.LinearAlgebra.BandTriangularMultiplyInPlace(
					Attributes.StorageTriangle,
					transpose, MatrixDiagonal, RowCount, TotalBandwidth - 1, storage.Data, denseRight.Storage);

				if (!Operations<T>.IsZero(leftFactor))
					result.AddScaledInPlace(productFactor, denseRight);
			}
			else if (Structure == MatrixStructure.Symmetric)
			{
				if (ReferenceEquals(denseRight, rightFactor))
					denseRight = rightFactor.ToDenseVector();
				CoreImplementations<T>.LinearAlgebra.BandSymmetricMultiplyAndAddInPlace(
					Attributes.StorageTriangle,
					RowCount, LowerBandwidth, productFactor,
					storage.Data, denseRight.Storage,
					leftFactor, denseResult.Storage);
			}

			return result;
		}

		#endregion

		#region Conversions

		/// <inheritdoc />
		public override T[] ToArray(MatrixElementOrder elementOrder)
		{
			var la = CoreImplementations<T>.LinearAlgebra;
			var result = new Array2D<T>(RowCount, ColumnCount);

			// symmetric is always stored in upper triangle!
			if (Structure == MatrixStructure.Symmetric)
			{
				// Symmetric storage holds only the upper bands. Each stored super-diagonal is
				// written both above and below the main diagonal of the full array.
				la.Copy(RowCount, storage.Data.Row(storage.UpperBandwidth), result.Diagonal(0));
				for (int i = 1; i <= storage.UpperBandwidth; i++)
				{
					la.Copy(RowCount - i, storage.Data.RowFrom(storage.UpperBandwidth - i, i), result.Diagonal(i));
					la.Copy(RowCount - i, storage.Data.RowFrom(storage.UpperBandwidth - i, i), result.Diagonal(-i));
				}
			}
			else if (elementOrder == MatrixElementOrder.ColumnMajor)
			{
				int startRow = 0;
				int startColumn = 0;
				// Unit diagonal ones are written directly. The start offsets then skip the storage
				// row that would otherwise overwrite them.
				if (Attributes.IsUnitDiagonal)
				{
					if (storage.UpperBandwidth == 0)
						startColumn = 1;
					if (LowerBandwidth == 0)
						startRow = 1;
					// In column-major order, diagonal element i sits at i * (RowCount + 1). With 3
					// rows these are indexes 0, 4 and 8.
					for (int i = 0; i < Math.Min(RowCount, ColumnCount); i++)
						result.Values[i * (RowCount + 1)] = Operations<T>.One;
				}

				for (int column = 0; column < ColumnCount; column++)
				{
					int start = RowIndex(column) + startColumn;
					int end = RowIndexPlusOne(column) - startRow;
					int length = end - start;

					// Once a column holds no stored elements, every later column is also outside
					// the band, so the loop stops.
					if (length == 0) break;
					la.Copy(length,
						storage.ColumnSlice(start, column),
						result.ColumnFrom(start, column)
					);
				}
			}
			else
			{
				for (int row = 0; row < ColumnCount; row++)
				{
					int a = Math.Max(storage.UpperBandwidth - row, 0);
					la.Copy(
						 TotalBandwidth - a - Math.Max(row - (RowCount - 1 - LowerBandwidth), 0),
						 storage.Data.ColumnFrom(a, row),
						 result.RowFrom(row, Math.Max(0, row - storage.UpperBandwidth))
					);
				}
				if (Attributes.IsUnitDiagonal)
				{
					for (int i = 0; i < Math.Min(RowCount, ColumnCount); i++)
						result.Values[i * (ColumnCount + 1)] = Operations<T>.One;
				}
			}
			return result.Values;
		}

		#endregion

		#region GetDiagonal

		/// <inheritdoc />
		public override Vector<T> GetDiagonal(int index, Intent intent)
		{

			if (index <= -RowCount)
				throw new ArgumentOutOfRangeException("index");
			if (index >= ColumnCount)
				throw new ArgumentOutOfRangeException("index");
			// The unit diagonal has no storage and is returned as a constant vector of ones.
			if (Attributes.IsUnitDiagonal && index == 0)
				return new ConstantVector<T>(Math.Min(RowCount, ColumnCount),
					 Operations<T>.One);
			// Diagonal -k of a symmetric matrix equals diagonal k, and only the upper one is
			// stored.
			if (Structure == MatrixStructure.Symmetric)
				index = Math.Abs(index);

			DenseVector<T> result;
			int length;
			if (index >= 0)
			{
				// Super-diagonal index has min(RowCount, ColumnCount - index) elements. A 4 by 6
				// matrix has 4 elements on diagonal 3 and 3 elements on diagonal 4.
				length = Math.Min(RowCount, ColumnCount - index);
				if (index > storage.UpperBandwidth)
					return new ConstantVector<T>(length, Operations<T>.Zero);
				result = Vector<T>.Create(length,
					 storage.Data.RowFrom(storage.UpperBandwidth - index, index));
			}
			else
			{
				length = Math.Min(RowCount + index, ColumnCount);
				if (-index > LowerBandwidth)
					return new ConstantVector<T>(length, Operations<T>.Zero);
				result = Vector<T>.Create(length,
					 storage.Data.Row(storage.UpperBandwidth - index));
			}
			// Without Intent.Copy the returned vector shares the band storage, so writing to it
			// changes the matrix.
			if (intent == Intent.Copy)
				return (DenseVector<T>)result.Clone();
			else
				return result;
		}

		#endregion

		#region IsWritable
		/// <summary>
		/// Returns a value that indicates if the element
		/// in row <paramref name="row"/> and column <paramref name="column"/> of this matrix
		/// can be changed at some time in the future.
		/// </summary>
		/// <param name="row">The row where the element is located.</param>
		/// <param name="column">The column where the element is located.</param>
		/// <returns>True if the element in row <paramref name="row"/> and column 
		/// <paramref name="column"/> can be changed; otherwise false.</returns>
		/// <exception cref="ArgumentOutOfRangeException"><paramref name="row"/>
		/// is less than zero or greater than or equal to <b>RowCount</b>
		/// or <paramref name="column" /> is less than zero or greater than or equal 
		/// to <b>ColumnCount</b>.</exception>
		public override bool IsElementWritable(int row, int column)
		{
			if (row < 0 || row >= RowCount)
				throw new ArgumentOutOfRangeException("row");
			if (column < 0 || column >= ColumnCount)
				throw new ArgumentOutOfRangeException("column");

			// Only positions inside the band and off an implied unit diagonal have storage that
			// can be written.
			int diagonal = column - row;
			if (diagonal > storage.UpperBandwidth ||
				 -diagonal > LowerBandwidth)
				return false;

			if (Attributes.IsUnitDiagonal && diagonal == 0)
				return false;

			return true;
		}
		#endregion

		#region CopyTo

		/// <inheritdoc />
		public override Matrix<T> CopyTo(Matrix<T> destination, TransposeOperation operation)
		{
			if (ReferenceEquals(destination, null))
				throw new ArgumentNullException("destination");

			// Fix transpose flags
			operation = operation & TransposeOperation.Transpose;

			if (RowCount > destination.RowCount)
				throw new DimensionMismatchException(DimensionType.Row,
					"destination", StringResources.GetString("dimensionMismatchNotEnoughRows"));

			if (ColumnCount > destination.ColumnCount)
				throw new DimensionMismatchException(DimensionType.Column,
					"destination", StringResources.GetString("dimensionMismatchNotEnoughColumns"));

			// Copies only the stored diagonals. Elements of destination outside the band are left
			// as they were.
			for (int i = -LowerBandwidth; i <= storage.UpperBandwidth; i++)
				GetDiagonal(i).CopyTo(destination.GetDiagonal(i));

			return destination;
		}

		#endregion

		#endregion

		#endregion

		#region LinearOperator

		#region Methods

		#region MultiplyInPlace

		/// <inheritdoc />
		public override Matrix<T> MultiplyInPlace(T factor)
		{
			// Multiplying by one changes nothing, so it returns without touching storage or
			// checking writability.
			if (Operations<T>.IsOne(factor))
				return this;

			// The implied ones of a unit diagonal cannot be scaled.
			if (Attributes.IsUnitDiagonal)
				throw new ComponentReadOnlyException();

			var la = CoreImplementations<T>.LinearAlgebra;
			if (Structure == MatrixStructure.Symmetric)
			{
				// A symmetric matrix is scaled one stored upper band at a time. Diagonal d has
				// RowCount - d elements.
				for (int diagonal = 0; diagonal <= LowerBandwidth; diagonal++)
					la.MultiplyInPlace(RowCount - diagonal, factor,
					  storage.RowSlice(UpperBandwidth - diagonal, diagonal));
			}
			else
			{
				for (int column = 0; column < ColumnCount; column++)
				{
					int start = RowIndex(column);
					int length = Length(column);
					// The first column with no stored elements ends the scan, as in ToArray.
					if (length == 0)
						break;
					la.MultiplyInPlace(length, factor,
					  storage.ColumnSlice(start, column));
				}
			}
			return this;
		}

		#endregion

		#region GetLU... GetCholesky... GetDeterminant


		/// <summary>
		/// Chooses the factorization from the structure. A symmetric or Hermitian matrix tries
		/// Cholesky first. If Cholesky fails, LU is used on a general band copy allocated with room
		/// for the LU factors, so the copy can be overwritten.
		/// </summary>
		private LinearOperator<T> GetDecomposition()
		{
			CholeskyDecomposition<T> cd;
			switch (Structure)
			{
				case MatrixStructure.General:
					return GetLUDecomposition(false);

				case MatrixStructure.Symmetric:
					// Only real symmetric matrices try Cholesky. Complex symmetric ones go
					// straight to LU.
					if (Operations<T>.IsReal)
					{
						cd = GetCholeskyDecomposition(false);
						if (cd.TryDecompose())
							return cd;
					}
					return ToGeneralBandMatrix(true).GetLUDecomposition(true);

				case MatrixStructure.Hermitian:
					cd = GetCholeskyDecomposition(false);
					if (cd.TryDecompose())
						return cd;
					return ToGeneralBandMatrix(true).GetLUDecomposition(true);
			}
			// Triangular structures reach this point. Callers only use this method for the General
			// and Symmetric cases.
			return null;
		}

		/// <inheritdoc />
		public override LUDecomposition<T> GetLUDecomposition(bool overwriteMatrix)
		{
			return DecompositionFactory<T>.Instance.CreateBandLU(this, overwriteMatrix);
		}

		/// <inheritdoc />
		public override CholeskyDecomposition<T> GetCholeskyDecomposition(bool overwriteMatrix)
		{
			if (!IsSymmetrical)
				throw new InvalidOperationException();
			BandMatrix<T> source = this;
			// Cholesky needs symmetric storage. A general band matrix whose values are symmetric
			// is first converted to symmetric storage taken from its upper triangle.
			if (Structure != MatrixStructure.Symmetric)
				source = ExtractSymmetric(this, storage.UpperBandwidth, MatrixTriangle.Upper);
			return DecompositionFactory<T>.Instance.CreateBandCholesky(
				source, overwriteMatrix);
		}

		#endregion

		#region SolveInPlace

		/// <overloads>
		/// <summary>
		/// Solves this matrix times <paramref name="result"/> equals <paramref name="rightHandSide"/>.
		/// </summary>
		/// <param name="operation">A value that specifies the transformation of the current matrix.</param>
		/// <param name="rightHandSide">The right hand side vector.</param>
		/// <param name="result">Contains the values of <paramref name="rightHandSide"/> after the method returns.</param>
		/// <returns>The vector <paramref name="result"/> that solves the equation.</returns>
		/// </overloads>
		/// <remarks>
		/// <para>This method uses LU decomposition to solve the equation. The
		/// matrix must be decomposed for each invocation of this method.</para>
		/// </remarks>
		public override Vector<T> SolveInto(TransposeOperation operation, Vector<T> rightHandSide, Vector<T> result)
		{
			CheckSquare();
			LinearOperator<T>.CheckNotNull(rightHandSide, "rightHandSide");

			if (ColumnCount != rightHandSide.Length)
				throw new DimensionMismatchException(DimensionType.Length, "rightHandSide", DimensionType.Column);

			DenseVector<T> inPlaceVector;

			// Drops the conjugate flag for types where it has no meaning.
			operation = operation & Operations<T>.TransposeMask;
			switch (Structure)
			{
				case MatrixStructure.General:
				case MatrixStructure.Symmetric:
					return GetDecomposition().SolveInto(operation, rightHandSide, result);

				case MatrixStructure.UpperTriangular:
				case MatrixStructure.LowerTriangular:
					if (ReferenceEquals(result, null))
						result = Vector<T>.Create(rightHandSide.Length);
					else if (result.Length != rightHandSide.Length)
						ThrowHelper.ThrowDimensionMismatch("rightHandSide", "result");

					if (RowCount < ColumnCount)
						throw new DimensionMismatchException(StringResources.GetString("matrixNotSquareInstance"));

					// A zero on the diagonal makes a triangular matrix singular, so this is
					// checked before the substitution.
					if (Operations<T>.IsZero(GetDiagonal().AbsoluteMin()))
						throw new MatrixSingularException();

					// The solve overwrites its vector, so the right side is copied into result
					// first and left unchanged.
					rightHandSide.CopyTo(result);
					inPlaceVector = result.AsDenseVector();
					CoreImplementations<T>.LinearAlgebra.BandTriangularSolveInPlace(
						Attributes.StorageTriangle,
						operation, MatrixDiagonal, ColumnCount, Bandwidth,
						 storage.Data, inPlaceVector.Storage);

					return inPlaceVector.CopyTo(result);
			}

			ThrowHelper.ThrowInvalidOperation();
			return null;
		}


		/// <overloads>
		/// <summary>
		/// Solves the equation <span class="code">this * result = rightHandSide</span>.
		/// </summary>
		/// <param name="operation">A value that specifies the transformation of the current matrix.</param>
		/// <param name="rightHandSide">The right hand side vector.</param>
		/// <param name="result">Contains the values of <paramref name="rightHandSide"/> after the method returns.</param>
		/// <returns>The matrix <paramref name="result"/> that solves the equation.</returns>
		/// </overloads>
		/// <remarks>
		/// <para>This method uses LU decomposition to solve the equation. The
		/// matrix must be decomposed for each invocation of this method.</para>
		/// </remarks>
		public override Matrix<T> SolveInto(TransposeOperation operation, Matrix<T> rightHandSide, Matrix<T> result)
		{
			CheckSquare();
			LinearOperator<T>.CheckNotNull(rightHandSide, "rightHandSide");
			CheckSameRowCount(rightHandSide, "rightHandSide");

			DenseMatrix<T> inPlaceMatrix;

			int count;
			switch (Structure)
			{
				case MatrixStructure.General:
				case MatrixStructure.Symmetric:
					return GetDecomposition().SolveInto(operation, rightHandSide, result);

				case MatrixStructure.UpperTriangular:
				case MatrixStructure.LowerTriangular:

					if (ReferenceEquals(result, null))
						result = Matrix<T>.Create(rightHandSide.RowCount, rightHandSide.ColumnCount);
					else
						rightHandSide.CheckSameDimensions("rightHandSide", result, "result");

					if (Operations<T>.IsZero(GetDiagonal().AbsoluteMin()))
						throw new MatrixSingularException();

					// As in the vector case, the copy keeps rightHandSide intact while result is
					// solved in place.
					rightHandSide.CopyTo(result);
					inPlaceMatrix = result.AsDenseMatrix();
					CoreImplementations<T>.Decompositions.BandTriangularSolve(
						Attributes.StorageTriangle,
						operation, MatrixDiagonal, RowCount, Bandwidth, result.ColumnCount,
						 storage.Data, inPlaceMatrix.Storage, out count);

					return inPlaceMatrix.CopyTo(result);
			}

			ThrowHelper.ThrowInvalidOperation();
			return null;
		}

		#region Determinant

		/// <summary>
		/// Computes the determinant of the matrix.
		/// </summary>
		/// <returns>The determinant of the matrix.</returns>
		/// <remarks>
		/// <para>This method uses LU decomposition to compute the determinant. The
		/// matrix must be decomposed for each invocation of this method.</para>
		/// </remarks>
		public override T GetDeterminant()
		{
			CheckSquare();
			T determinant;

			switch (Structure)
			{
				case MatrixStructure.General:
				case MatrixStructure.Symmetric:
					return GetDecomposition().GetDeterminant();

				case MatrixStructure.UpperTriangular:
				case MatrixStructure.LowerTriangular:
					ArrayAttributes aa = Attributes;
					// A unit-diagonal triangular matrix has determinant one.
					if (aa.IsUnitDiagonal)
						return Operations<T>.One;
					Extreme.Collections.Array2D<T> values = this.storage.Data;
					// The determinant of a triangular matrix is the product of its diagonal, which
					// is storage row UpperBandwidth. Diagonal 2, 3 and 0.5 gives 3.
					determinant = values[storage.UpperBandwidth, 0];
					for (int i = 1; i < RowCount; i++)
						determinant = Operations<T>.Multiply(determinant, values[storage.UpperBandwidth, i]);
					return determinant;
			}

			ThrowHelper.ThrowInvalidOperation();
			return default(T);
		}
		#endregion

		#region GetInverse

		/// <summary>
		/// Computes the inverse of this matrix.
		/// </summary>
		/// <param name="overwrite">True to overwrite the matrix with its inverse, false to compute 
		/// the inverse in a new matrix.</param>
		/// <returns>A matrix containing the inverse of the current matrix.</returns>
		/// <exception cref="MatrixSingularException">The inverse of this matrix does not exist.</exception>
		public override Matrix<T> GetInverse(bool overwrite)
		{
			CheckSquare();
			switch (Structure)
			{
				case MatrixStructure.General:
				case MatrixStructure.Symmetric:
					return GetDecomposition().GetInverse();

				case MatrixStructure.UpperTriangular:
				case MatrixStructure.LowerTriangular:
					return null;
			}

			ThrowHelper.ThrowInvalidOperation();
			return null;
		}
		#endregion

		#region IsSingular

		/// <inheritdoc/>
		public override bool IsSingular()
		{
			switch (Structure)
			{
				case MatrixStructure.General:
				case MatrixStructure.Symmetric:
					return GetDecomposition().IsSingular();

				case MatrixStructure.UpperTriangular:
				case MatrixStructure.LowerTriangular:
					return false;
			}

			ThrowHelper.ThrowInvalidOperation();
			return false;
		}
		#endregion

		#region EstimateConditionNumber

		/// <inheritdoc />
		public override T EstimateConditionNumber()
		{
			switch (Structure)
			{
				case MatrixStructure.General:
				case MatrixStructure.Symmetric:
					return GetDecomposition().EstimateConditionNumber();

				case MatrixStructure.UpperTriangular:
				case MatrixStructure.LowerTriangular:
					return default(T);
			}

			ThrowHelper.ThrowInvalidOperation();
			return default(T);
		}
		#endregion
		#endregion

		#endregion

		#endregion

		#region ISerializable Members

		/// <inheritdoc />
		[SecurityPermission(SecurityAction.LinkDemand,
			Flags = SecurityPermissionFlag.SerializationFormatter)]
		public override void GetObjectData(System.Runtime.Serialization.SerializationInfo info, StreamingContext context)
		{
			if (ReferenceEquals(info, null))
				throw new ArgumentNullException("info");

			base.GetObjectData(info, context);
			// The whole backing array is written together with the offset, because the storage may
			// start partway into a shared array.
			info.AddValue("values", storage.Data.Values, storage.Data.Values.GetType());
			info.AddValue("offset", storage.Data.Offset);
			info.AddValue("kl", LowerBandwidth);
			// Only the bandwidths are saved, not the leading dimension. The deserializing
			// constructor rebuilds the leading dimension from these values.
			info.AddValue("ku", storage.UpperBandwidth);
		}
		#endregion

		#region Internal Members

		/// <summary>
		/// Exposes the raw band array without copying, for sharing by other band matrices.
		/// </summary>
		internal Extreme.Collections.Array2D<T> Storage
		{
			get
			{
				return storage.Data;
			}
		}
		#endregion

		/// <summary>
		/// Shown in the debugger instead of the raw storage, listing rows, columns and band
		/// properties.
		/// </summary>
		private class DebugView
		{
			BandMatrix<T> matrix;
			public DebugView(BandMatrix<T> mx)
			{
				matrix = mx;
			}
			public RowCollection<T> Rows
			{
				get
				{
					return matrix.Rows;
				}
			}
			public ColumnCollection<T> Columns
			{
				get
				{
					return matrix.Columns;
				}
			}
			public int LowerBandwidth
			{
				get
				{
					return matrix.LowerBandwidth;
				}
			}
			public int UpperBandwidth
			{
				get
				{
					return matrix.UpperBandwidth;
				}
			}
			public bool IsSymmetrical
			{
				get
				{
					return matrix.IsSymmetrical;
				}
			}
			public bool IsUnitDiagonal
			{
				get
				{
					return matrix.IsUnitDiagonal;
				}
			}
			public bool IsUpperTriangular
			{
				get
				{
					return matrix.IsUpperTriangular;
				}
			}
			public bool IsLowerTriangular
			{
				get
				{
					return matrix.IsLowerTriangular;
				}
			}
		}

	}
}
