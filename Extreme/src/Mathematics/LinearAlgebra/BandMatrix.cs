using System;
using System.Diagnostics;
using System.Runtime.Serialization;
using System.Security.Permissions;

using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Optimization;
using Extreme.Mathematics.Implementation;

namespace Extreme.Mathematics.LinearAlgebra
{
	/// <summary>
	/// Represents a band matrix.
	/// </summary>
	/// <seealso cref="Matrix"/>
	/// <seealso cref="SparseMatrix"/>
	[Serializable]				
	[DebuggerDisplay("{GetType().Name}, rows={this.rowCount}, columns={this.columnCount} ")]
	[DebuggerTypeProxy(typeof(BandMatrix.DebugView))]
	public sealed class BandMatrix : Matrix, IDoubleStorage, ISerializable
	{
		/// <summary>
		/// Band storage: element (row, column) lives at band row (row - column + upperBandwidth),
		/// same column. With upperBandwidth 2, element (1, 3) sits in band row 0, column 3, and the
		/// main diagonal is band row 2.
		/// </summary>
		private Extreme.Mathematics.Generic.LinearAlgebra.BandStorage<double> storage;
		/// <summary>
		/// Number of subdiagonals kept. After clamping it is at most rowCount - 1.
		/// </summary>
		private int lowerBandwidth;
		/// <summary>
		/// Number of superdiagonals kept. After clamping it is at most columnCount - 1.
		/// </summary>
		private int upperBandwidth;

		/// <summary>
		/// Which triangle the storage describes. For symmetric matrices it names the stored half,
		/// which is always Upper in the constructors shown.
		/// </summary>
		internal MatrixTriangle triangleMode;
		/// <summary>
		/// When UnitDiagonal, the main diagonal is implicit: reads give 1 and writes throw.
		/// </summary>
		internal MatrixDiagonal diagonalMode;
		/// <summary>
		/// Decides which kernels Solve, GetDeterminant, GetInverse and the product use. It must
		/// stay consistent with the bandwidths and triangleMode.
		/// </summary>
		internal MatrixStructure structure;

		#region Constructors

		/// <summary>
		/// Initializes a new instance of the <see cref="BandMatrix"/> class.
		/// </summary>
		/// <param name="rowCount">The number of rows.</param>
		/// <param name="columnCount">The number of columns.</param>
		/// <param name="lowerBandwidth">The lower bandwidth.</param>
		/// <param name="upperBandwidth">The upper bandwidth.</param>
		[Obsolete("Use the corresponding Matrix.CreateBanded() method instead.")]
		public BandMatrix(int rowCount, int columnCount, int lowerBandwidth, int upperBandwidth)
			: this(rowCount, columnCount, lowerBandwidth, upperBandwidth, false)
		{}

		/// <summary>
		/// Initializes a new instance of the <see cref="BandMatrix"/> class.
		/// </summary>
		/// <param name="rowCount">The number of rows.</param>
		/// <param name="columnCount">The number of columns.</param>
		/// <param name="lowerBandwidth">The lower bandwidth.</param>
		/// <param name="upperBandwidth">The upper bandwidth.</param>
		/// <param name="allocateForLUDecomposition">if <c>true</c> storage is allocated
		/// for the LU decomposition.</param>
		[Obsolete("Use the corresponding Matrix.CreateBanded() method instead.")]
		public BandMatrix(int rowCount, int columnCount, int lowerBandwidth, int upperBandwidth, bool allocateForLUDecomposition)
			: base(rowCount, columnCount)
		{
			// A matrix with n rows has at most n - 1 subdiagonals, so a larger request is clamped.
			// For a 3x3 matrix, lowerBandwidth 5 becomes 2.
			this.lowerBandwidth = Math.Min(rowCount - 1, lowerBandwidth);
			this.upperBandwidth = Math.Min(columnCount - 1, upperBandwidth);
			storage = new Extreme.Mathematics.Generic.LinearAlgebra.BandStorage<double>(columnCount, 
				this.lowerBandwidth, this.upperBandwidth, allocateForLUDecomposition);

			// The structure is derived from the clamped bandwidths, so this call must come after
			// they are set.
			FinishConstruction();
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="BandMatrix"/> class.
		/// </summary>
		/// <param name="triangleMode">The triangle mode.</param>
		/// <param name="rowCount">The number of rows.</param>
		/// <param name="columnCount">The number of columns.</param>
		/// <param name="bandwidth">The bandwidth.</param>
		/// <param name="diagonalMode">The diagonal mode.</param>
		[Obsolete("Use the corresponding Matrix.CreateUpper/LowerBanded() method instead.")]
		public BandMatrix(MatrixTriangle triangleMode,
			int rowCount, int columnCount, int bandwidth, MatrixDiagonal diagonalMode)
			: base(rowCount, columnCount)
		{
			// Only Upper or Lower are accepted. Both, or any other value, throws before storage is
			// allocated.
			if (triangleMode == MatrixTriangle.Upper)
			{
				lowerBandwidth = 0;
				// Upper triangular band: no subdiagonals, and the superdiagonal count is clamped
				// to columnCount - 1.
				upperBandwidth = Math.Min(columnCount - 1, bandwidth);
			}
			else if (triangleMode == MatrixTriangle.Lower)
			{
				// Lower triangular band: no superdiagonals, and the subdiagonal count is clamped
				// to rowCount - 1.
				lowerBandwidth = Math.Min(rowCount - 1, bandwidth);
				upperBandwidth = 0;
			}
			else throw new ArgumentOutOfRangeException("triangleMode");

			storage = new Extreme.Mathematics.Generic.LinearAlgebra.BandStorage<double>(columnCount,
				lowerBandwidth, upperBandwidth, false);

			this.triangleMode = triangleMode;
			this.diagonalMode = diagonalMode;
			// The structure follows the triangle mode and is not recomputed from the bandwidths
			// here.
			structure = (triangleMode == MatrixTriangle.Upper) ?
				MatrixStructure.UpperTriangular : MatrixStructure.LowerTriangular;
		}

		/// <summary>
		/// Wraps existing two-dimensional storage, so the result shares elements with source. The
		/// bandwidth is not clamped here.
		/// </summary>
		internal BandMatrix(MatrixTriangle triangleMode, int rowCount, int columnCount,
			int bandwidth, MatrixDiagonal diagonalMode, Array2D<double> source) :
			base(rowCount, columnCount)
		{
			this.triangleMode = triangleMode;
			this.diagonalMode = diagonalMode;

			if (triangleMode == MatrixTriangle.Upper)
			{
				structure = MatrixStructure.UpperTriangular;
				upperBandwidth = bandwidth;
				storage = new Extreme.Mathematics.Generic.LinearAlgebra.BandStorage<double>(bandwidth, source);
			}
			else
			{
				structure = MatrixStructure.LowerTriangular;
				lowerBandwidth = bandwidth;
				// For a lower band the diagonal is band row 0, because the upper bandwidth is 0.
				storage = new Extreme.Mathematics.Generic.LinearAlgebra.BandStorage<double>(0, source);
			}
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="BandMatrix"/> class.
		/// </summary>
		/// <param name="rowCount">The number of rows and columns. Must be a square matrix.</param>
		/// <param name="bandwidth">The bandwidth.</param>
		/// <param name="triangleMode">The triangle mode.</param>
		/// <param name="diagonalMode">The diagonal mode.</param>
		[Obsolete("Use the corresponding Matrix.CreateUpper/LowerBanded() method instead.")]
		public BandMatrix(MatrixTriangle triangleMode,
			int rowCount, int bandwidth, MatrixDiagonal diagonalMode)
			: this(triangleMode, rowCount, rowCount, bandwidth, diagonalMode)
		{}

		/// <summary>
		/// Initializes a new instance of the <see cref="BandMatrix"/> class.
		/// </summary>
		/// <param name="rowCount">The number of rows and columns. Must be a square matrix.</param>
		/// <param name="bandwidth">The bandwidth.</param>
		[Obsolete("Use the corresponding Matrix.CreateSymmetricBanded() method instead.")]
		public BandMatrix(int rowCount, int bandwidth)
			: base(rowCount, rowCount)
		{
			// Symmetric band: the lower and upper bandwidths are equal. Only the upper half and
			// the diagonal are stored, in upperBandwidth + 1 band rows.
			lowerBandwidth = upperBandwidth = Math.Min(rowCount - 1, bandwidth);
			storage = new Extreme.Mathematics.Generic.LinearAlgebra.BandStorage<double>(this.columnCount,
				upperBandwidth, 0, false);
			// Upper is the stored half. GetValue and SetValue swap indices of lower elements onto
			// it.
			triangleMode = MatrixTriangle.Upper;
			diagonalMode = MatrixDiagonal.NonUnitDiagonal;
			structure = MatrixStructure.Symmetric;
		}

		/// <summary>
		/// Wraps a flat array without copying. Offdiagonal is the leading dimension, the distance
		/// between consecutive columns of band storage.
		/// </summary>
		internal BandMatrix(int rowCount, int columnCount, int lowerBandwidth, int upperBandwidth,
			double[] source, int offset, int offdiagonal) :
			base(rowCount, columnCount)
		{
			this.lowerBandwidth = Math.Min(rowCount - 1, lowerBandwidth);
			this.upperBandwidth = Math.Min(columnCount - 1, upperBandwidth);
			storage = new Extreme.Mathematics.Generic.LinearAlgebra.BandStorage<double>(
				this.upperBandwidth, source, offset, offdiagonal);

			FinishConstruction();
		}

		internal BandMatrix(int rowCount, int columnCount,
			int lowerBandwidth, int upperBandwidth, Array2D<double> source)
			: base(rowCount, columnCount)
		{
			this.lowerBandwidth = Math.Min(rowCount - 1, lowerBandwidth);
			this.upperBandwidth = Math.Min(columnCount - 1, upperBandwidth);
			// Shares source storage. The band origin is taken from the upperBandwidth argument as
			// passed, before clamping.
			storage = new Extreme.Mathematics.Generic.LinearAlgebra.BandStorage<double>(upperBandwidth, source);

			FinishConstruction();
		}

		/// <summary>
		/// Restores the fields written by GetObjectData. The key names must match the ones used
		/// there.
		/// </summary>
		private BandMatrix(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			triangleMode = (MatrixTriangle)info.GetInt32("uplo");
			diagonalMode = (MatrixDiagonal)info.GetInt32("diag");

			lowerBandwidth = info.GetInt32("kl");
			upperBandwidth = info.GetInt32("ku");
			structure = (MatrixStructure)info.GetInt32("structure");
			int offset = info.GetInt32("offset");

			int offdiagonal;
			// The leading dimension is not serialized, so it is rebuilt from the bandwidths. A
			// symmetric band stores only ku + 1 rows per column. A general band with kl = 1 and ku
			// = 2 stores 4.
			if (structure == MatrixStructure.Symmetric)
				offdiagonal = upperBandwidth + 1;
			else
				offdiagonal = upperBandwidth + lowerBandwidth + 1;

			double[] source = (double[])info.GetValue("values", typeof(double[]));

			storage = new Extreme.Mathematics.Generic.LinearAlgebra.BandStorage<double>(
				upperBandwidth, source, offset, offdiagonal);
		}

		/// <summary>
		/// Classifies the matrix from its bandwidths. When both are 0, the first branch wins and a
		/// diagonal matrix is marked upper triangular.
		/// </summary>
		private void FinishConstruction()
		{
			if (LowerBandwidth == 0)
			{
				triangleMode = MatrixTriangle.Upper;
				structure = MatrixStructure.UpperTriangular;
			}
			else if (UpperBandwidth == 0)
			{
				triangleMode = MatrixTriangle.Lower;
				structure = MatrixStructure.LowerTriangular;
			}
			else
			{
				triangleMode = MatrixTriangle.Both;
				structure = MatrixStructure.General;
			}

			// Matrices built through this path always have an explicitly stored diagonal.
			diagonalMode = MatrixDiagonal.NonUnitDiagonal;
		}

		#endregion

		#region Private support methods

		/// <summary>
		/// First row of the given column that lies inside the band. With upperBandwidth 2, column 4
		/// starts at row 2 and column 1 starts at row 0.
		/// </summary>
		private int FirstBandRow(int index)
		{
			return Math.Max(0, index - upperBandwidth);
		}
		/// <summary>
		/// One past the last row of the given column inside the band, capped at rowCount. With
		/// lowerBandwidth 1 and 5 rows, column 4 gives min(6, 5) = 5.
		/// </summary>
		private int LastBandRow(int index)
		{
			return Math.Min(index + 1 + lowerBandwidth, rowCount);
		}

		/// <summary>
		/// Count of band elements in a column. The column 4 example above gives 5 - 2 = 3.
		/// </summary>
		private int BandRows(int index)
		{
			return LastBandRow(index) - FirstBandRow(index);
		}

		#endregion

		/// <summary>
		/// Extracts a banded matrix from a general matrix.
		/// </summary>
		/// <param name="matrix">The matrix.</param>
		/// <param name="lowerBandwidth">The number of codiagonals below the main diagonal to 
		/// include in the banded matrix.</param>
		/// <param name="upperBandwidth">The number of codiagonals above the main diagonal to 
		/// include in the banded matrix.</param>
		public static BandMatrix Extract(Matrix matrix, int lowerBandwidth, int upperBandwidth)
		{
			// Writable intent: dense input may share storage with the result, as described for the
			// overload below.
			return Extract(matrix, lowerBandwidth, upperBandwidth, Intent.Writable);
		}

		/// <summary>
		/// Extracts a banded matrix from a general matrix.
		/// </summary>
		/// <param name="matrix">The matrix.</param>
		/// <param name="lowerBandwidth">The number of codiagonals below the main diagonal to 
		/// include in the banded matrix.</param>
		/// <param name="upperBandwidth">The number of codiagonals above the main diagonal to 
		/// include in the banded matrix.</param>
		/// <param name="intent">The use intent for the newly created matrix. If the matrix has a
		/// dense internal storage scheme and <see cref="Intent.Copy"/> is not specified as intent,
		/// the returned matrix will share storage with the original matrix.</param>
		public static BandMatrix Extract(Matrix matrix, int lowerBandwidth, int upperBandwidth,
			Intent intent)
		{
			if (object.ReferenceEquals(matrix, null))
				throw new ArgumentNullException("matrix");
			if (lowerBandwidth < 0)
				throw new ArgumentOutOfRangeException("lowerBandwidth");
			if (upperBandwidth < 0)
				throw new ArgumentOutOfRangeException("upperBandwidth");

			DenseMatrix denseMatrix = matrix as DenseMatrix;

			// Dense input and no Copy intent: the result wraps the dense matrix's storage instead
			// of copying, so writes show up in both.
			if (!object.ReferenceEquals(denseMatrix, null) && intent != Intent.Copy)
				return new BandMatrix(matrix.rowCount, matrix.columnCount,
					lowerBandwidth, upperBandwidth, denseMatrix.Storage);

			BandMatrix result = Matrix.CreateBanded(matrix.rowCount,
				matrix.columnCount, lowerBandwidth, upperBandwidth);

			// Copy path: copies diagonal by diagonal, the main diagonal and the superdiagonals
			// first, then the subdiagonals from -1 down to -lowerBandwidth.
			for (int i = 0; i <= upperBandwidth; i++)
				matrix.GetDiagonal(i).CopyTo(result.GetDiagonal(i));
			for (int i = 1; i <= lowerBandwidth; i++)
				matrix.GetDiagonal(-i).CopyTo(result.GetDiagonal(-i));
			return result;
		}

		/// <summary>
		/// Extracts a banded matrix from a triangular matrix.
		/// </summary>
		/// <param name="matrix">The matrix.</param>
		/// <param name="triangleMode">The triangle of the matrix to include in the banded matrix.</param>
		/// <param name="bandwidth">The number of codiagonals above the main diagonal (if <paramref name="triangleMode"/>
		/// is <see cref="MatrixTriangle.Upper"/>) or below the main diagonal (if <see cref="MatrixTriangle.Lower"/>)to 
		/// include in the banded matrix.</param>
		/// <param name="unitDiagonal">Specifies whether the unit diagonal of <paramref name="matrix"/> should
		/// be included in the banded matrix or not.</param>
		/// <remarks>
		/// If the triangular matrix is triangularly stored, and its triangle mode and diagonal mode match that of
		/// the banded matrix, a new banded matrix that shares the storage with the triangular matrix is returned.
		/// </remarks>
		public static BandMatrix Extract(TriangularMatrix matrix, MatrixTriangle triangleMode,
			int bandwidth, MatrixDiagonal unitDiagonal)
		{
			return Extract(matrix, triangleMode, bandwidth, unitDiagonal, Intent.Writable);
		}

		/// <summary>
		/// Extracts a banded matrix from a triangular matrix.
		/// </summary>
		/// <param name="matrix">The matrix.</param>
		/// <param name="triangleMode">The triangle of the matrix to include in the banded matrix.</param>
		/// <param name="bandwidth">The number of codiagonals above the main diagonal (if <paramref name="triangleMode"/>
		/// is <see cref="MatrixTriangle.Upper"/>) or below the main diagonal (if <see cref="MatrixTriangle.Lower"/>)to 
		/// include in the banded matrix.</param>
		/// <param name="unitDiagonal">Specifies whether the unit diagonal of <paramref name="matrix"/> should
		/// be included in the banded matrix or not.</param>
		/// <param name="intent">The use intent for the <see cref="BandMatrix"/>. If <paramref name="intent"/>
		/// is not <see cref="Intent.Copy"/>, <paramref name="matrix"/> is triangularly stored, its triangle mode
		/// and diagonal mode match those of the result, and its bandwidth is equal to <paramref name="bandwidth"/>, 
		/// a new banded 
		/// matrix that shares the storage with <paramref name="matrix"/> is returned.</param>
		public static BandMatrix Extract(Matrix matrix, MatrixTriangle triangleMode,
			int bandwidth, MatrixDiagonal unitDiagonal, Intent intent)
		{
			if (object.ReferenceEquals(matrix, null))
				throw new ArgumentNullException("matrix");
			if (bandwidth < 0)
				throw new ArgumentOutOfRangeException("bandwidth");

			TriangularMatrix triangularMatrix = matrix as TriangularMatrix;

			// The shared-storage path requires a triangular source with the same triangle mode and
			// no Copy intent. The diagonal mode of the source is not compared here.
			if (!object.ReferenceEquals(triangularMatrix, null) && intent != Intent.Copy &&
				triangularMatrix.TriangleMode == triangleMode)
				return new BandMatrix(matrix.rowCount, matrix.columnCount,
					bandwidth, bandwidth, triangularMatrix.Storage);

			BandMatrix result;

			if (triangleMode == MatrixTriangle.Upper)
				result = Matrix.CreateUpperBanded(matrix.rowCount,
					matrix.columnCount, bandwidth, unitDiagonal);
			else
				result = Matrix.CreateLowerBanded(matrix.rowCount,
					matrix.columnCount, bandwidth, unitDiagonal);


			// With a unit diagonal, copying starts at offdiagonal 1, because diagonal 0 is
			// implicit in the result.
			int firstOffdiagonal = (unitDiagonal == MatrixDiagonal.NonUnitDiagonal) ? 0 : 1;

			// Source diagonal i is written to result diagonal i - firstOffdiagonal, or its
			// negative for Lower. The loop covers offdiagonals firstOffdiagonal through bandwidth.
			if (triangleMode == MatrixTriangle.Lower)
				for (int i = firstOffdiagonal; i <= bandwidth; i++)
					matrix.GetDiagonal(-i)
						.CopyTo(result.GetDiagonal(firstOffdiagonal - i));
			else
				for (int i = firstOffdiagonal; i <= bandwidth; i++)
					matrix.GetDiagonal(i)
						.CopyTo(result.GetDiagonal(i - firstOffdiagonal));

			return result;
		}

		/// <summary>
		/// Extracts a symmetric banded matrix from a general matrix.
		/// </summary>
		/// <param name="matrix">The matrix.</param>
		/// <param name="bandwidth">The number of codiagonals above the main diagonal 
		/// to include in the symmetric banded matrix.</param>
		/// <param name="triangleMode">The triangle of the matrix to include in the symmetric banded matrix.
		/// The opposite triangle is not inspected, and need not be symmetrical.</param>
		public static BandMatrix ExtractSymmetric(Matrix matrix, int bandwidth, 
			MatrixTriangle triangleMode)
		{
			return ExtractSymmetric(matrix, bandwidth, triangleMode, Intent.Writable);
		}

		/// <summary>
		/// Extracts a symmetric banded matrix from a general matrix.
		/// </summary>
		/// <param name="matrix">The matrix.</param>
		/// <param name="bandwidth">The number of codiagonals above the main diagonal 
		/// to include in the symmetric banded matrix.</param>
		/// <param name="triangleMode">The triangle of the matrix to include in the symmetric banded matrix.
		/// The opposite triangle is not inspected, and need not be symmetrical.</param>
		/// <param name="intent">The use intent for the returned <see cref="BandMatrix"/> object.
		/// If the matrix is a symmetric banded matrix, and <paramref name="intent"/> is
		/// not <see cref="Intent.Copy"/>, a banded matrix is returned that shares the storage with
		/// the symmetric banded matrix.</param>
		public static BandMatrix ExtractSymmetric(Matrix matrix, int bandwidth,
			MatrixTriangle triangleMode, Intent intent)
		{
			if (object.ReferenceEquals(matrix, null))
				throw new ArgumentNullException("matrix");
			if (bandwidth < 0)
				throw new ArgumentOutOfRangeException("bandwidth");

			// Any TriangularMatrix without Copy intent takes the sharing path. triangleMode is not
			// consulted on this path.
			TriangularMatrix symmetricMatrix = matrix as TriangularMatrix;
			if (!object.ReferenceEquals(symmetricMatrix, null) && intent != Intent.Copy)
			{
				return new BandMatrix(matrix.rowCount, matrix.columnCount,
					bandwidth, bandwidth, symmetricMatrix.Storage);
			}

			// Symmetric result: only superdiagonals 0..bandwidth are written. The stored upper
			// half represents both halves.
			BandMatrix result = Matrix.CreateSymmetricBanded(matrix.rowCount, bandwidth);

			// Lower mode reads subdiagonal -i into stored superdiagonal i. This is valid because
			// the two are equal in a symmetric matrix, and the upper triangle of the source is
			// never read.
			if (triangleMode == MatrixTriangle.Lower)
				for (int i = 0; i <= bandwidth; i++)
				{
					Vector target = result.GetDiagonal(i);
					matrix.GetDiagonal(-i).GetSubvector(0, target.Length - 1).CopyTo(target);
				}
			else
				for (int i = 0; i <= bandwidth; i++)
				{
					Vector target = result.GetDiagonal(i);
					matrix.GetDiagonal(i).GetSubvector(0, target.Length - 1).CopyTo(target);
				}

			return result;
		}

		#region Matrix properties and methods
		#region Class-specific properties and methods

		/// <summary>
		/// The band width needed by the triangular kernels. For a triangular band, one of the two
		/// bandwidths is 0, so this is the nonzero one.
		/// </summary>
		private int Bandwidth
		{
			get
			{
				return Math.Max(this.lowerBandwidth, this.upperBandwidth);
			}
		}

		/// <summary>
		/// Gets the number of codiagonals above the main diagonal.
		/// </summary>
		/// <value>The number of codiagonals above the main diagonal.</value>
		public int UpperBandwidth
		{
			get
			{
				return upperBandwidth;
			}
		}

		/// <summary>
		/// Gets the number of codiagonals below the main diagonal.
		/// </summary>
		/// <value>The number of codiagonals below the main diagonal.</value>
		public int LowerBandwidth
		{
			get
			{
				return lowerBandwidth;
			}
		}

		/// <summary>
		/// Gets the total number of codiagonals in the banded matrix.
		/// </summary>
		/// <value>The total number of codiagonals in the banded matrix.</value>
		public int TotalBandwidth
		{
			get
			{
				// Number of band rows in general storage. For kl = 1 and ku = 2 this is 4.
				return LowerBandwidth + 1 + UpperBandwidth;
			}
		}

		#endregion
		
		#region Matrix properties

		/// <summary>
		/// <para>Gets a <see cref="bool"/> value indicating whether the matrix is
		/// symmetrical.</para>
		/// <para>A matrix is symmetrical if it is identical to its transpose, i.e. if
		/// <c>A = T(A)</c>.</para>
		/// </summary>
		/// <value><c>true</c> if the matrix is symmetrical; otherwise, <c>false</c>.</value>
		/// <remarks>
		/// Only a matrix that has as many rows as columns can be symmetrical.
		/// </remarks>
		public override bool IsSymmetrical
		{
			get
			{
				// Symmetric storage is symmetric by construction, so no element comparison is
				// needed.
				if (this.structure == MatrixStructure.Symmetric)
					return true;

				// Unequal bandwidths are reported as not symmetrical without inspecting values,
				// even if the extra diagonals hold zeros.
				if (LowerBandwidth != UpperBandwidth)
					return false;
				if (rowCount != columnCount)
					return false;

				// Start of the main diagonal in band storage (band row upperBandwidth, first
				// column).
				int from1 = storage.Data.Offset + upperBandwidth * storage.Data.LeadingDimension;
				int from2 = storage.Data.Offset + upperBandwidth + LowerBandwidth;

				double[] source = storage.Data.Values;

				for (int offdiagonal = 1; offdiagonal <= LowerBandwidth; offdiagonal++)
				{
					int valueCount = this.rowCount - offdiagonal;
					for (int i = 0; i < valueCount; i++)
						if (source[from1 + offdiagonal] != source[from2 + offdiagonal])
							return false;
				}

				return true;
			}
		}

		/// <summary>
		/// Gets a value indicating whether the matrix is sparsely stored.
		/// </summary>
		/// <value><c>true</c> if the matrix is sparsely stored; otherwise, <c>false</c>.</value>
		/// <remarks>
		/// <para>If this property returns <c>true</c>, the
		/// matrix should be stored in a sparse matrix structure, which usually
		/// only allocates storage for the non-zero elements.</para>
		/// </remarks>
		public override bool IsSparse
		{
			get
			{
				// Band matrices always report sparse, whatever their bandwidth.
				return true;
			}
		}

		/// <summary>
		/// Gets a <see cref="bool"/> value indicating whether the matrix
		/// has a unit diagonal, that is a diagonal where all elements equal 1.
		/// </summary>
		/// <value><c>true</c> if the matrix has a unit diagonal; otherwise, <c>false</c>.</value>
		public override bool IsUnitDiagonal
		{
			get
			{
				return this.diagonalMode == MatrixDiagonal.UnitDiagonal;
			}
		}

		/// <summary>
		/// Gets a <see cref="bool"/> value indicating whether the matrix is an
		/// upper-triangular matrix, that is a square matrix whose elements
		/// below the main diagonal are all zero.
		/// </summary>
		/// <value><c>true</c> if the matrix is upper-triangular; otherwise, <c>false</c>.</value>
		/// <remarks>
		/// Non-square matrices cannot be triangular.
		/// </remarks>
		public override bool IsUpperTriangular
		{
			get
			{
				// No stored subdiagonals means every element below the diagonal is an implicit
				// zero.
				if (LowerBandwidth == 0)
					return true;

				// Otherwise only the stored subdiagonal elements are checked for exact zero.
				// Elements outside the band are zero by definition.
				for (int column = 0; column < columnCount; column++)
				{
					int lastRow = LastBandRow(column);

					for (int row = column + 1; row < lastRow; row++)
						if (GetValue(row, column) != 0)
							return false;
				}

				return true;
			}
		}

		/// <summary>
		/// Gets a <see cref="bool"/> value indicating whether the matrix is a
		/// lower-triangular matrix, that is a square matrix whose elements
		/// above the main diagonal are all zero.
		/// </summary>
		/// <value><c>true</c> if the matrix is lower-triangular; otherwise, <c>false</c>.</value>
		/// <remarks>
		/// Non-square matrices cannot be triangular.
		/// </remarks>
		public override bool IsLowerTriangular
		{
			get
			{
				// No stored superdiagonals means every element above the diagonal is an implicit
				// zero.
				if (upperBandwidth == 0)
					return true;

				for (int column = 0; column < columnCount; column++)
				{
					int firstRow = FirstBandRow(column);

					// Checks only the stored part of the column above the diagonal, from the first
					// band row up to the row just above it.
					for (int row = firstRow; row < column; row++)
						if (GetValue(row, column) != 0)
							return false;
				}

				return true;
			}
		}

		/// <summary>
		/// Stores the <see cref="BandMatrix"/> in a <see cref="GeneralBandMatrix"/>.
		/// </summary>
		/// <returns>The banded matrix in <see cref="GeneralBandMatrix"/> form.</returns>
		public BandMatrix ToGeneralBandMatrix()
		{
			return ToGeneralBandMatrix(false);
		}

		/// <summary>
		/// Stores the <see cref="BandMatrix"/> in a <see cref="GeneralBandMatrix"/>.
		/// </summary>
		/// <param name="allocateForLUDecomposition">if <c>true</c> storage is allocated
		/// for the LU decomposition.</param>
		/// <returns>The banded matrix in <see cref="GeneralBandMatrix"/> form.</returns>
		public BandMatrix ToGeneralBandMatrix(bool allocateForLUDecomposition)
		{
			// The new matrix has the same bandwidths and gets its own storage, so later changes to
			// either matrix do not affect the other.
			BandMatrix result = new BandMatrix(rowCount, columnCount, 
				lowerBandwidth, upperBandwidth, allocateForLUDecomposition);

			Array2D<double> source = storage.Data;
			Array2D<double> destination = result.storage.Data;
			LinearAlgebraOperations<double, DoubleComplex> implementation = 
				CoreImplementations.LinearAlgebra;

			for (int i = 0; i < TotalBandwidth; i++)
			{
				int count;
				// Band row i holds superdiagonal upperBandwidth - i, whose first element is in
				// column upperBandwidth - i. The copy starts there so that unused leading cells
				// are skipped.
				if (upperBandwidth - i > 0)
				{
					count = Math.Min(rowCount, columnCount - (upperBandwidth - i));
					implementation.Copy(count, 
						source.RowFrom(i, upperBandwidth - i),
						destination.RowFrom(i, upperBandwidth - i));
				}
				else
				{
					// Band rows at and below the diagonal start in column 0. They get shorter as i
					// grows past upperBandwidth, because the subdiagonal runs out of rows.
					count = Math.Min(rowCount + (upperBandwidth - i), columnCount);
					implementation.Copy(count,
						source.Row(i),
						destination.Row(i));
				}
			}

			// The symmetric source stores only the upper half, so each superdiagonal is copied
			// again into the matching subdiagonal band row of the general result.
			if (structure == MatrixStructure.Symmetric)
			{
				for (int index = 1; index <= LowerBandwidth; index++)
				{
					implementation.Copy(columnCount - index,
						source.RowFrom(LowerBandwidth - index, index),
						destination.Row(upperBandwidth + index));
				}
			}

			return result;
		}

		/// <summary>
		/// Builds a band row as a vector of the requested length. Positions outside the band read
		/// as zero, and positions inside share band storage.
		/// </summary>
		private Vector GetRowGeneralBand(int length, int row, 
			int startColumn, int endColumn,
			Intent intent)
		{
			int firstPossibleValue = Math.Max(0, row - LowerBandwidth);
			int lastPossibleValue = Math.Min(columnCount - 1, row + upperBandwidth);

			// When the requested span misses the band entirely, every element is an implicit zero.
			if (endColumn < firstPossibleValue || startColumn > lastPossibleValue)
				return new ConstantVector(length, 0);

			// A positive leftOffset counts requested positions before the band starts. A positive
			// rightOffset counts those after it ends.
			int leftOffset = firstPossibleValue - startColumn;
			int rightOffset = endColumn - lastPossibleValue;

			if (leftOffset > 0)
			{
				ArraySlice<double> bandStorage = storage.RowSlice(row, firstPossibleValue);

				rightOffset = Math.Max(rightOffset, 0);

				// The BandVector exposes storage only between leftOffset and length - rightOffset
				// - 1 and reports zero elsewhere.
				return new BandVector(length, leftOffset,
					length - rightOffset - 1, bandStorage.Values,
					bandStorage.Offset, bandStorage.Stride, true);
			}
			else
			{
				ArraySlice<double> bandStorage = storage.RowSlice(row, startColumn);

				if (rightOffset > 0)
				{
					return new BandVector(length, 0,
						length - rightOffset - 1, bandStorage.Values,
						bandStorage.Offset, bandStorage.Stride, true);
				}
				else
				{
					// We take a dense shortcut
					return Vector.Create(length - startColumn, bandStorage);
				}
			}
		}

		/// <summary>
		/// Column counterpart of GetRowGeneralBand, using FirstBandRow and LastBandRow for the band
		/// limits.
		/// </summary>
		private Vector GetColumnGeneralBand(int length, int column,
			int startRow, int endRow,
			Intent intent)
		{
			int firstPossibleValue = FirstBandRow(column);
			// LastBandRow is exclusive, so 1 is subtracted to get the last row inside the band.
			int lastPossibleValue = LastBandRow(column) - 1;

			if (endRow < firstPossibleValue || startRow > lastPossibleValue)
				return new ConstantVector(length, 0);

			int topOffset = firstPossibleValue - startRow;
			int bottomOffset = endRow - lastPossibleValue;

			bottomOffset = Math.Max(bottomOffset, 0);

			if (topOffset > 0)
			{

				ArraySlice<double> bandStorage = storage.ColumnSlice(firstPossibleValue, column);

				return new BandVector(length, topOffset,
					length - bottomOffset - 1, bandStorage.Values,
					bandStorage.Offset, bandStorage.Stride, true);
			}
			else
			{
				ArraySlice<double> bandStorage = storage.ColumnSlice(startRow, column);

				if (bottomOffset > 0)
				{
					return new BandVector(length, 0,
						length - startRow - bottomOffset - 1,
						bandStorage.Values, bandStorage.Offset,
						bandStorage.Stride, true);
				}
				else
				{
					// We take a dense shortcut
					return Vector.Create(length - startRow, bandStorage);
				}
			}
		}

		/// <summary>
		/// Gets the specified row of the current <see cref="Matrix"/>.
		/// </summary>
		/// <param name="row">The zero-based index of the row to return.</param>
		/// <param name="startColumn">The column at which to start copying the row elements.</param>
		/// <param name="endColumn">The column at which to stop copying the row elements.</param>
		/// <param name="columnStride">The stride of the elements.</param>
		/// <param name="intent">The <see cref="Intent"/> with which to cache a
		/// copy of the row, if necessary.
		/// If this <see cref="Matrix"/> and the returned <see cref="Vector"/> have
		/// a dense storage, and <i>intent</i> is not <see cref="Intent.Copy"/>,
		/// the returned vector shares storage with the source matrix.</param>
		/// <returns>A <see cref="Vector"/> that contains the specified slice of elements
		/// in the specified row.</returns>
		/// <remarks>
		/// <para>If <paramref name="startColumn"/> is greater than
		/// <paramref name="endColumn"/>, the result will have a negative
		/// stride.</para>
		/// </remarks>
		public override Vector GetRow(int row, int startColumn, int endColumn, int columnStride, Intent intent)
		{
			int length;

			if (row < 0 || row >= this.rowCount)
				throw new ArgumentOutOfRangeException("row");
			if (startColumn < 0 || startColumn >= this.columnCount)
				throw new ArgumentOutOfRangeException("startColumn");
			if (endColumn < 0 || endColumn >= this.columnCount)
				throw new ArgumentOutOfRangeException("endColumn");

			if (columnStride == 1)
			{
				// Unit stride: the range includes both ends, so columns 2..5 give length 4.
				length = 1 + Math.Abs(endColumn - startColumn);
			}
			else
			{
				// For other strides, endColumn is snapped to the last column actually reached, and
				// length counts the steps plus one (post-increment). Start 0, end 7, stride 3
				// gives length 2, then endColumn 6 and length 3.
				length = Math.Abs(endColumn - startColumn) / columnStride;
				endColumn = startColumn + length++ * columnStride;
			}

			// The requested span lies wholly right of the band in this row.
			if (startColumn > row + upperBandwidth)
				return new ConstantVector(length, 0);
			// The requested span lies wholly left of the band in this row.
			if (endColumn < row - LowerBandwidth)
				return new ConstantVector(length, 0);

			// Symmetric halves, implicit unit diagonals and strides cannot be served as one
			// storage view, so the general element-by-element path is used.
			if (IsSymmetrical || IsUnitDiagonal || columnStride != 1)
				return base.GetRow(row, startColumn, endColumn, columnStride, intent);

			// Row-major order swaps the roles of rows and columns relative to band storage, so the
			// column helper serves rows here.
			if (ElementOrder == MatrixElementOrder.RowMajor)
				return GetColumnGeneralBand(length, row, startColumn, endColumn, intent);
			else
				return GetRowGeneralBand(length, row, startColumn, endColumn, intent);
		}

		/// <summary>
		/// Gets the specified column of the current <see cref="Matrix"/>.
		/// </summary>
		/// <param name="column">The zero-based index of the column to return.</param>
		/// <param name="startRow">The column at which to start copying the row elements.</param>
		/// <param name="endRow">The column at which to stop copying the row elements.</param>
		/// <param name="rowStride">The stride of the elements.</param>
		/// <param name="intent">The <see cref="Intent"/> with which to cache a
		/// copy of the column, if necessary.
		/// If this <see cref="Matrix"/> and the returned <see cref="Vector"/> have
		/// a dense storage, and <i>intent</i> is not <see cref="Intent.Copy"/>,
		/// the returned vector shares storage with the source matrix.</param>
		/// <returns>A <see cref="Vector"/> that contains the specified slice of elements
		/// in the specified column.</returns>
		/// <remarks>
		/// <para>If <paramref name="startRow"/> is greater than
		/// <paramref name="endRow"/>, the result will have a negative
		/// stride.</para>
		/// </remarks>
		public override Vector GetColumn(int column, int startRow, int endRow, int rowStride, Intent intent)
		{
			int length;

			if (column < 0 || column >= this.columnCount)
				throw new ArgumentOutOfRangeException("column");
			if (startRow < 0 || startRow >= this.rowCount)
				throw new ArgumentOutOfRangeException("startRow");
			if (endRow < 0 || endRow >= this.rowCount)
				throw new ArgumentOutOfRangeException("endRow");


			if (rowStride == 1)
			{
				length = 1 + Math.Abs(endRow - startRow);
			}
			else
			{
				length = Math.Abs(endRow - startRow) / rowStride;
				endRow = startRow + length++ * rowStride;
			}

			// The requested span lies wholly below the band in this column.
			if (startRow > column + LowerBandwidth)
				return new ConstantVector(length, 0);
			// The requested span lies wholly above the band in this column.
			if (endRow < column - upperBandwidth)
				return new ConstantVector(length, 0);

			// The same conditions as GetRow force the general path.
			if (IsSymmetrical || IsUnitDiagonal || rowStride != 1)
				return base.GetColumn(column, startRow, endRow, rowStride, intent);

			// As in GetRow, row-major order swaps which helper serves a column.
			if (ElementOrder == MatrixElementOrder.RowMajor)
				return GetRowGeneralBand(length, column, startRow, endRow, intent);
			else
				return GetColumnGeneralBand(length, column, startRow, endRow, intent);
		}

		#endregion
		#region Matrix methods

		/// <summary>
		/// Gets the value of the element at the specified row and column
		/// of the matrix.
		/// </summary>
		/// <param name="row">The row of the element.</param>
		/// <param name="column">The column of the element.</param>
		/// <returns>The value of the element at the specified position
		/// in the matrix.</returns>
		public override double GetValue(int row, int column)
		{
			// Symmetric storage holds only the upper half, so a lower element is read from its
			// mirror (column, row).
			if (structure == MatrixStructure.Symmetric && row > column)
			{
				int index = row;
				row = column;
				column = index;
			}

			// Converts to the band row index. A result outside 0..TotalBandwidth-1 is off the band
			// and reads as 0 without touching storage.
			row = row - column + upperBandwidth;
			if (row < 0 || row >= TotalBandwidth)
				return 0;

			// The unit diagonal is implicit: 1 is returned and the stored value is ignored.
			if (this.diagonalMode == MatrixDiagonal.UnitDiagonal && row == upperBandwidth)
				return 1;
			else
				return storage.Data[row, column];
		}

		/// <summary>
		/// Sets the element at the specified row and column.
		/// </summary>
		/// <param name="value">The new value of the element.</param>
		/// <param name="row">The row to use for indexing.</param>
		/// <param name="column">The column to use for indexing.</param>
		public override void SetValue(double value, int row, int column)
		{
			// Writes to the lower half of a symmetric matrix land on the mirrored upper element,
			// so (i, j) and (j, i) stay equal.
			if (structure == MatrixStructure.Symmetric && row > column)
			{
				int index = row;
				row = column;
				column = index;
			}

			int diagonal = column - row;
			// Elements off the band have no storage and cannot be set, even to zero.
			if (diagonal > upperBandwidth || -diagonal > LowerBandwidth)
				throw new ComponentReadOnlyException();

			// The implicit unit diagonal cannot be overwritten.
			if (this.diagonalMode == MatrixDiagonal.UnitDiagonal && diagonal == 0)
				throw new ComponentReadOnlyException();

			// Band row upperBandwidth - diagonal is the same mapping GetValue uses.
			storage.Data.Values[storage.Data.GetIndex(upperBandwidth - diagonal, column)] = value;
		}

		/// <summary>
		/// Sets all elements of the <see cref="Matrix"/> to zero.
		/// </summary>
		public override void SetToZero()
		{
			// Zeroing would have to change the implicit 1s, so unit-diagonal matrices throw before
			// anything is cleared.
			if (diagonalMode == MatrixDiagonal.UnitDiagonal)
				throw new ComponentReadOnlyException();

			LinearAlgebraOperations<double, DoubleComplex> implementation = 
				CoreImplementations.LinearAlgebra;

			if (structure == MatrixStructure.Symmetric)
			{
				for (int j = 0; j < columnCount; j++)
				{
					int firstRow = FirstBandRow(j);
					int lastRow = Math.Min(j + 1, rowCount);

					int bandRows = lastRow - firstRow;
					// In the loops that follow, the first column with no band rows ends the loop.
					// Later columns are assumed empty as well.
					if (bandRows == 0)
						break;
					// The symmetric case clears only the stored upper half and the diagonal of
					// each column.
					ArraySlice<double> bandStorage = storage.ColumnSlice(
						firstRow + upperBandwidth, j);

					Array.Clear(bandStorage.Values,
						bandStorage.Offset, bandRows);
				}
			}
			else
			{
				for (int j = 0; j < columnCount; j++)
				{
					int firstRow = FirstBandRow(j);
					int lastRow = LastBandRow(j);

					int bandRows = lastRow - firstRow;
					if (bandRows == 0)
						break;
					ArraySlice<double> bandStorage = storage.ColumnSlice(
						firstRow, j);

					Array.Clear(bandStorage.Values,
						bandStorage.Offset, bandRows);
				}
			}
		}

		#endregion

		#region Arithmetic methods
		#region Matrix sums

		/// <summary>
		/// Gets a copy of the current object.
		/// </summary>
		public override void CloneData()
		{
			// Replaces shared storage with a private copy, so that later writes no longer reach
			// other matrices that wrapped the same array.
			storage = storage.Clone();
		}

		#endregion
		#region Matrix products

		/// <summary>
		/// Computes the product of the current matrix with a given vector.
		/// </summary>
		/// <param name="alpha">A scalar to multiply to the product.</param>
		/// <param name="vector">The vector to multiply with the current matrix.</param>
		/// <param name="beta">A scalar to multiply to <i>resultVector</i>.</param>
		/// <param name="trans">Specifies which operation to perform.</param>
		/// <param name="resultVector">Store the result here. On entry, the contents of this vector
		/// are used to compute the new value, but not overwritten.</param>
		/// <returns>The result vector.</returns>
		public override DenseVector AddProductToVector(double alpha, Vector vector, TransposeOperation trans,
			double beta, DenseVector resultVector)
		{
			ThrowHelper.CheckProductDimensions(this, vector, trans, resultVector);
			if (object.ReferenceEquals(resultVector, null))
				resultVector = Vector.Create(trans.IsTransposed() ? columnCount : rowCount);

			// With alpha 0 the matrix is never read. With beta 0 the result is zeroed instead of
			// scaled, so NaN or infinity already in it does not survive as 0 * NaN.
			if (alpha == 0d)
			{
				if (beta == 0d)
					resultVector.SetToZero();
				else
					resultVector.MultiplyInPlace(beta);

				return resultVector;
			}

			DenseVector denseVector = vector as DenseVector;
			// The kernels need dense storage, so sparse or other vectors are densified first.
			if (object.ReferenceEquals(denseVector, null))
				denseVector = vector.ToDenseVector();

			// General bands, and triangular bands that are not square, use the general band
			// kernel, because the triangular kernel assumes a square matrix.
			if (structure == MatrixStructure.General ||
				(structure == MatrixStructure.UpperTriangular ||
				 structure == MatrixStructure.LowerTriangular) &&
				 rowCount != columnCount)
			{
				CoreImplementations.LinearAlgebra.BandMultiplyAndAddInPlace(
					trans,
					rowCount, columnCount,
					LowerBandwidth, upperBandwidth,
					alpha,
					storage.Data,
					denseVector.Storage,
					beta, resultVector.Storage);
			}
			else if (structure == MatrixStructure.LowerTriangular ||
				structure == MatrixStructure.UpperTriangular)
			{
				// The triangular kernel overwrites its vector argument. When beta is 0, the input
				// is copied into the result, transformed there and then scaled by alpha.
				if (beta == 0d)
				{
					vector.CopyTo(resultVector);
					denseVector = resultVector;
				}
				else
					resultVector.MultiplyInPlace(beta);

				// If denseVector is still the caller's own vector, it is copied so that the
				// in-place kernel does not change the caller's data.
				if (ReferenceEquals(denseVector, vector))
					denseVector = vector.ToDenseVector();

				CoreImplementations.LinearAlgebra.
					BandTriangularMultiplyInPlace(triangleMode,
						trans, diagonalMode, rowCount,
						Bandwidth, storage.Data,
						denseVector.Storage);

				if (beta != 0d)
					resultVector.AddScaledInPlace(alpha, denseVector);
				else if (alpha != 1d)
					resultVector.MultiplyInPlace(alpha);
			}
			else if (structure == MatrixStructure.Symmetric)
			{
				// The symmetric kernel is given a copy, for the same reason as above, when the
				// input is already dense.
				if (ReferenceEquals(denseVector, vector))
					denseVector = vector.ToDenseVector();

				// The symmetric kernel receives LowerBandwidth, which equals the upper bandwidth
				// for symmetric storage.
				CoreImplementations.LinearAlgebra.BandSymmetricMultiplyAndAddInPlace(
					triangleMode,
					rowCount,
					LowerBandwidth,
					alpha,
					storage.Data,
					denseVector.Storage,
					beta,
					resultVector.Storage);
			}

			return resultVector;
		}

		/// <summary>
		/// Returns an array containing all values stored in the matrix.
		/// </summary>
		/// <param name="elementOrder">A value indicating how matrix elements are ordered in the array.</param>
		/// <returns>An array containing the values of the matrix.</returns>
		public override double[] ToArray(MatrixElementOrder elementOrder)
		{
			LinearAlgebraOperations<double, DoubleComplex> implementation = 
				CoreImplementations.LinearAlgebra;
			Array2D<double> result = new Array2D<double>(rowCount, columnCount);

			if (structure == MatrixStructure.Symmetric)
			{
				// Symmetric output: the stored diagonal goes to diagonal 0, and each stored
				// superdiagonal is written to both diagonal +k and diagonal -k.
				implementation.Copy(rowCount,
					storage.Data.Row(UpperBandwidth),
					result.Diagonal(0));
				for (int offdiagonal = 1; offdiagonal <= UpperBandwidth; offdiagonal++)
				{
					implementation.Copy(rowCount - offdiagonal,
						storage.Data.RowFrom(UpperBandwidth - offdiagonal, offdiagonal),
						result.Diagonal(offdiagonal));
					implementation.Copy(rowCount - offdiagonal,
						storage.Data.RowFrom(UpperBandwidth - offdiagonal, offdiagonal),
						result.Diagonal(-offdiagonal));
				}
			}
			else
			{
				if (elementOrder == MatrixElementOrder.ColumnMajor)
				{
					int firstOffdiagonal = 0;
					int lastOffdiagonal = 0;

					if (diagonalMode == MatrixDiagonal.UnitDiagonal)
					{
						// With a unit diagonal, the stored diagonal row is skipped by shifting the
						// first or last band row, depending on which side of the band is empty.
						if (UpperBandwidth == 0)
							firstOffdiagonal = 1;
						if (LowerBandwidth == 0)
							lastOffdiagonal = 1;

						// Writes the implicit 1s in column-major order. Diagonal element i sits at
						// i * (rowCount + 1), so for 4 rows the indices are 0, 5, 10 and 15.
						for (int i = 0; i < Math.Min(rowCount, columnCount); i++)
							result.Values[i * (rowCount + 1)] = 1;
					}

					for (int j = 0; j < columnCount; j++)
					{
						int firstRow = FirstBandRow(j) + firstOffdiagonal;
						int lastRow = LastBandRow(j) - lastOffdiagonal;
						int bandRows = lastRow - firstRow;
						if (bandRows == 0)
							break;
						implementation.Copy(bandRows,
							storage.ColumnSlice(firstRow, j),
							result.ColumnFrom(firstRow, j));
					}
				}
				else
				{
					for (int j = 0; j < columnCount; j++)
					{
						// Row-major order: band column j is copied as row j of the result. Band
						// rows above upperBandwidth - j have no matrix element and are skipped.
						int first = Math.Max(upperBandwidth - j, 0);

						implementation.Copy(
							TotalBandwidth - first - Math.Max(j - (rowCount - 1 - LowerBandwidth), 0),
							storage.Data.ColumnFrom(first, j),
							result.RowFrom(j, Math.Max(0, j - upperBandwidth)));
					}

					if (diagonalMode == MatrixDiagonal.UnitDiagonal)
					{
						// Row-major diagonal index is i * (columnCount + 1). Here the 1s are
						// written after the band copy.
						for (int i = 0; i < Math.Min(rowCount, columnCount); i++)
							result.Values[i * (columnCount + 1)] = 1;
					}
				}
			}

			return result.Values;
		}

		/// <summary>
		/// Gets the specified diagonal of the matrix.
		/// </summary>
		/// <param name="index">The diagonal index. Use 0 for the main diagonal, a positive
		/// value for super- and a negative value for subdiagonals.</param>
		/// <param name="intent">The <see cref="Intent"/> with which to cache a copy of
		/// the diagonal elements.</param>
		/// <returns>The requested diagonal.</returns>
		public override Vector GetDiagonal(int index, Intent intent)
		{
			DenseVector diagonalVector;

			// Valid diagonal indices run from -(rowCount - 1) to columnCount - 1.
			if (index <= -rowCount)
				throw new ArgumentOutOfRangeException("index");
			if (index >= columnCount)
				throw new ArgumentOutOfRangeException("index");

			// The implicit unit diagonal has no storage, so a read-only vector of 1s is returned.
			if (this.diagonalMode == MatrixDiagonal.UnitDiagonal && index == 0)
				return new ConstantVector(Math.Min(rowCount, columnCount), 1d);

			// A symmetric subdiagonal equals the matching superdiagonal, so the stored
			// superdiagonal is returned for either sign.
			if (structure == MatrixStructure.Symmetric)
				index = Math.Abs(index);

			if (index >= 0)
			{
				// A superdiagonal is limited by both rows and remaining columns. For a 3x5 matrix,
				// diagonal 3 has min(3, 2) = 2 elements.
				int length = Math.Min(rowCount, columnCount - index);
				
				// Diagonals beyond the band return a zero constant vector, not a writable view.
				if (index > upperBandwidth)
					return new ConstantVector(length, 0);
				
				// Without Copy intent, the vector shares band storage, and writes to it change the
				// matrix.
				diagonalVector = Vector.Create(length, 
					storage.Data.RowFrom(upperBandwidth - index, index));
			}
			else
			{
				// A subdiagonal has rowCount - |index| elements, capped at columnCount.
				int length = Math.Min(rowCount + index, columnCount);
				if (-index > LowerBandwidth)
					return new ConstantVector(length, 0);

				diagonalVector = Vector.Create(length, 
					storage.Data.Row(upperBandwidth - index));
			}

			if (intent == Intent.Copy)
				diagonalVector = (DenseVector)diagonalVector.Clone();
			return diagonalVector;
		}

		/// <summary>
		/// Gets a value indicating whether the element at the specified row and column of the
		/// matrix is writable.
		/// </summary>
		/// <param name="row">The row of the element.</param>
		/// <param name="column">The column of the element.</param>
		/// <returns></returns>
		/// <remarks>
		/// <para><see cref="MatrixElementOrder.RowMajor"/> row elements are considered
		/// writable if the row index is between 0 and the number of stored rows, and the
		/// column index is between the rowIndex - (lower bandwidth) and rowIndex + 
		/// (upper bandwidth).</para>
		/// <para><see cref="MatrixElementOrder.ColumnMajor"/> row elements are considered
		/// writable if the column index is between 0 and the number of stored columns, and
		/// the row index is between the columnIndex - (upper bandwidth) and columnIndex + 
		/// (lower bandwidth).</para>
		/// </remarks>
		public override bool IsElementWritable(int row, int column)
		{
			if (row < 0 || row >= this.rowCount)
				throw new ArgumentOutOfRangeException("row");
			if (column < 0 || column >= this.columnCount)
				throw new ArgumentOutOfRangeException("column");


			int diagonal = column - row;
			// Writability mirrors SetValue: only in-band elements off the implicit unit diagonal
			// can be written.
			if (diagonal > UpperBandwidth || -diagonal > LowerBandwidth)
				return false;

			if (this.diagonalMode == MatrixDiagonal.UnitDiagonal && diagonal == 0)
				return false;

			return true;
		}

		/// <summary>
		/// Copies the current matrix to another matrix.
		/// </summary>
		/// <param name="matrix">The <see cref="Matrix"/> class to create a copy of the current matrix.</param>
		/// <param name="transpose">Specifies whether to copy the transpose of the matrix.</param>
		/// <returns>The matrix <i>matrix</i>.</returns>
		public override Matrix CopyTo(Matrix matrix, TransposeOperation transpose)
		{
			if (object.ReferenceEquals(matrix, null))
				throw new ArgumentNullException("matrix");

			transpose = transpose & TransposeOperation.Transpose;

			// The target may be larger than this matrix. Only the band diagonals are copied, and
			// every other target element keeps its value.
			if (this.rowCount > matrix.rowCount)
				throw new DimensionMismatchException(DimensionType.Row, 
					"matrix", StringResources.GetString("dimensionMismatchNotEnoughRows"));
			if (this.columnCount > matrix.columnCount)
				throw new DimensionMismatchException(DimensionType.Column, 
					"matrix", StringResources.GetString("dimensionMismatchNotEnoughColumns"));

			for (int offdiagonal = -LowerBandwidth; offdiagonal <= UpperBandwidth; offdiagonal++)
			{
				GetDiagonal(offdiagonal).CopyTo(matrix.GetDiagonal(offdiagonal));
			}

			return matrix;
		}

		/// <summary>
		/// Multiplies all values of the matrix with a constant.
		/// </summary>
		/// <param name="factor">The constant with which to multiply the matrix.</param>
		/// <returns>
		/// The matrix overwritten with the result.
		/// </returns>
		public override Matrix Multiply(double factor)
		{
			// Scaling by 1 is a no-op, so it returns before the unit-diagonal check.
			if (factor == 1)
				return this;
			// An implicit unit diagonal cannot be scaled, so the matrix is left unchanged and an
			// exception is thrown.
			if (diagonalMode == MatrixDiagonal.UnitDiagonal)
				throw new ComponentReadOnlyException();

			LinearAlgebraOperations<double, DoubleComplex> implementation = 
				CoreImplementations.LinearAlgebra;
			if (structure == MatrixStructure.Symmetric)
			{
				// Symmetric: scales each stored superdiagonal row. Diagonal j has rowCount - j
				// elements.
				for (int j = 0; j <= UpperBandwidth; j++)
				{
					implementation.MultiplyInPlace(rowCount - j, 
						factor, storage.Data.RowFrom(UpperBandwidth - j, j));
				}
			}
			else
			{
				for (int j = 0; j < columnCount; j++)
				{
					int bandRowFrom = FirstBandRow(j);
					int bandRowCount = BandRows(j);

					if (bandRowCount == 0)
						break;

					implementation.MultiplyInPlace(bandRowCount,
							factor, storage.ColumnSlice(bandRowFrom, j));
				}
			}

			return this;
		}
		#endregion
		#region Matrix decompositions

		/// <summary>
		/// Computes the LU-decomposition of the matrix and optionally replaces the
		/// matrix with the decomposition data.
		/// </summary>
		/// <remarks>
		/// <para>The <see cref="LUDecomposition"/> contains the matrix's LU decomposition.
		/// </para> 
		/// <para>Note that if you use <see cref="DenseMatrix"/> on an object returned by
		/// one of the <see cref="O:GetLUDecomposition"/> methods to solve a system, the
		/// decomposition data is compacted into that object. In that case, using the object's
		/// indexer or any method that accesses elements to solve a system is illegal.</para>
		/// <para>Note that the returned object actually shares the internal data with the
		/// calling object. If you need both the result and the original matrix and must
		/// not need to create a copy.</para>
		/// </remarks>
		/// <param name="overwriteMatrix">if set to <c>true</c>, the matrix is overwritten
		/// with the decomposition data, otherwise a new object is created.</param>
		/// <returns></returns>
		/// <exception cref="InvalidOperationException">The calling object was not a
		/// square matrix.</exception>
		/// <exception cref="SingularMatrixException">The calling object is singular.</exception>
		public override LUDecomposition GetLUDecomposition(bool overwriteMatrix)
		{
			return new GeneralBandLUDecomposition(this, overwriteMatrix);
		}

		/// <summary>
		/// Computes the Cholesky decomposition of the matrix.
		/// </summary>
		/// <remarks>
		/// <para>The <see cref="CholeskyDecomposition"/> contains the matrix's Cholesky decomposition.
		/// </para> 
		/// <para>Note that if you use <see cref="DenseMatrix"/> on an object returned by
		/// one of the <see cref="O:GetCholeskyDecomposition"/> methods to solve a system, the
		/// decomposition data is compacted into that object. In that case, using the object's
		/// indexer or any method that accesses elements to solve a system is illegal.</para>
		/// <para>Note that the returned object actually shares the internal data with the
		/// calling object. If you need both the result and the original matrix and must
		/// not need to create a copy.</para>
		/// </remarks>
		/// <exception cref="InvalidOperationException">The calling object was not a
		/// symmetrical square matrix.</exception>
		/// <param name="overwriteMatrix">if set to <c>true</c>, the matrix is overwritten
		/// with the decomposition data, otherwise a new object is created.</param>
		/// <returns></returns>
		/// <exception cref="MatrixNotPositiveDefiniteException">
		/// The matrix is not square or not positive definite.</exception>
		public override CholeskyDecomposition GetCholeskyDecomposition(bool overwriteMatrix)
		{
			if (!IsSymmetrical)
				throw new InvalidOperationException();

			// Cholesky needs symmetric band storage. A general band whose values are symmetrical
			// is converted by copying its upper half.
			BandMatrix storageMatrix = this;
			if (structure != MatrixStructure.Symmetric)
				storageMatrix = ExtractSymmetric(this, UpperBandwidth, MatrixTriangle.Upper);

			return new BandCholeskyDecomposition(storageMatrix, overwriteMatrix);
		}

		/// <summary>
		/// Solves a non-singular system of linear equations for a vector of
		/// right hand sides, modifying the right hand side values.
		/// </summary>
		/// <param name="rightHandSide">The right hand side vector.</param>
		/// <param name="overwrite">Specifies whether to overwrite the contents of
		/// <i>rightHandSide</i> with the result of the computation.</param>
		/// <returns>The solution <i>x</i> of the system <c>A * x = <i>rightHandSide</i></c>.</returns>
		/// <exception cref="MatrixNotSquareException">
		/// The matrix is not square.</exception>
		/// <exception cref="MatrixSingularException">
		/// The matrix is singular.</exception>
		/// <exception cref="DimensionMismatchException">
		/// The length of <i>rightHandSide</i> does not equal the number of columns in the matrix.</exception>
		public override DenseVector Solve(DenseVector rightHandSide, bool overwrite)
		{
			if (object.ReferenceEquals(rightHandSide, null))
				throw new ArgumentNullException("rightHandSide");

			if (this.columnCount != rightHandSide.Length)
				throw new DimensionMismatchException(DimensionType.Length,
					"rightHandSide", DimensionType.Column);

			switch (structure)
			{
				case MatrixStructure.General:
					// The LU decomposition is built without overwriting, so this matrix is left
					// intact.
					GeneralBandLUDecomposition generalDecomposition = new GeneralBandLUDecomposition(this, false);
					return generalDecomposition.Solve(rightHandSide, overwrite);
				case MatrixStructure.UpperTriangular:
				case MatrixStructure.LowerTriangular:
					// Only tall or square triangular matrices are accepted. An exact zero on the
					// diagonal is reported as singular before the kernel is called.
					if (this.rowCount < this.columnCount)
						throw new DimensionMismatchException(StringResources.GetString("matrixNotSquareInstance"));
					if (this.GetDiagonal().AbsoluteMin() == 0)
						throw new Extreme.Mathematics.LinearAlgebra.MatrixSingularException();

					DenseVector result = rightHandSide;
					// The triangular kernel solves in place, so a copy is made unless the caller
					// allowed overwriting.
					if (overwrite == false)
						result = (DenseVector)rightHandSide.Clone();

					TransposeOperation trans = TransposeOperation.None;
					CoreImplementations.LinearAlgebra.BandTriangularSolveInPlace(triangleMode, 
						trans, diagonalMode,
						columnCount, Bandwidth, storage.Data, result.Storage);
					return result;
				case MatrixStructure.Symmetric:
					BandCholeskyDecomposition choleskyDecomposition = 
						new BandCholeskyDecomposition(this, false);

					// Cholesky is tried first. If the matrix is not positive definite, the solve
					// falls back to LU on a general-band copy with room for pivoting, which leaves
					// this matrix unchanged.
					if (choleskyDecomposition.TryDecompose())
						return choleskyDecomposition.Solve(rightHandSide, overwrite);

					generalDecomposition = 
						new GeneralBandLUDecomposition(this.ToGeneralBandMatrix(true), true);
					return generalDecomposition.Solve(rightHandSide, overwrite);

				default:
					GlobalBase.Unreachable();
					return null;
			}
		}

		/// <summary>
		/// Solves a non-singular system of linear equations for a matrix of
		/// right hand sides, modifying the right hand side values.
		/// </summary>
		/// <param name="rightHandSide">The matrix containing the right hand side vectors.</param>
		/// <param name="overwrite">Specifies whether to overwrite the contents of
		/// <i>rightHandSide</i> with the result of the computation.</param>
		/// <returns>The solution <i>x</i> of the system <c>A * x = <i>rightHandSide</i></c>.</returns>
		/// <exception cref="MatrixNotSquareException">
		/// The matrix is not square.</exception>
		/// <exception cref="MatrixSingularException">
		/// The matrix is singular.</exception>
		/// <exception cref="DimensionMismatchException">
		/// The number of rows of <i>rightHandSide</i> does not equal the number of rows of the matrix.</exception>
		public override DenseMatrix Solve(DenseMatrix rightHandSide, bool overwrite)
		{
			if (object.ReferenceEquals(rightHandSide, null))
				throw new ArgumentNullException("rightHandSide");

			if (rowCount != columnCount)
				throw new MatrixNotSquareException();

			if (this.rowCount != rightHandSide.rowCount)
				throw new DimensionMismatchException(DimensionType.Row, "rightHandSide", DimensionType.Row);

			int info = 0;

			switch (structure)
			{
				case MatrixStructure.General:
					GeneralBandLUDecomposition generalDecomposition = new GeneralBandLUDecomposition(this, false);
					return generalDecomposition.Solve(rightHandSide, overwrite);
				case MatrixStructure.UpperTriangular:
				case MatrixStructure.LowerTriangular:
					// An exact zero on the diagonal makes a triangular system singular. It is
					// detected before any right-hand side is modified.
					if (this.GetDiagonal().AbsoluteMin() == 0)
						throw new Extreme.Mathematics.LinearAlgebra.MatrixSingularException();

					DenseMatrix result = rightHandSide;
					if (overwrite == false)
						result = rightHandSide.ToDenseMatrix();

					// info from the kernel is not inspected after this call.
					CoreImplementations.Decompositions.BandTriangularSolve(triangleMode, 
						TransposeOperation.None, diagonalMode, rowCount, Bandwidth, result.columnCount, 
						storage.Data, result.Storage, out info);

					return result;
				case MatrixStructure.Symmetric:
					BandCholeskyDecomposition choleskyDecomposition = 
						new BandCholeskyDecomposition(this, false);

					if (choleskyDecomposition.TryDecompose())
						return choleskyDecomposition.Solve(rightHandSide, overwrite);

					generalDecomposition = new GeneralBandLUDecomposition(ToGeneralBandMatrix(true), true);
					return generalDecomposition.Solve(rightHandSide, overwrite);
					
				default:
					GlobalBase.Unreachable();
					return null;
			}
		}

		/// <summary>
		/// Solves a non-singular system of linear equations for a matrix of
		/// right hand sides, modifying the right hand side values.
		/// </summary>
		/// <param name="rightHandSide">The matrix containing the right hand side vectors.</param>
		/// <param name="overwrite">Specifies whether to overwrite the contents of
		/// <i>rightHandSide</i> with the result of the computation.</param>
		/// <returns>The solution <i>x</i> of the system <c>A * x = <i>rightHandSide</i></c>.</returns>
		/// <exception cref="MatrixNotSquareException">
		/// The matrix is not square.</exception>
		/// <exception cref="MatrixSingularException">
		/// The matrix is singular.</exception>
		/// <exception cref="DimensionMismatchException">
		/// The number of rows of <i>rightHandSide</i> does not equal the number of rows of the matrix.</exception>
		public override DenseMatrix SolveTranspose(DenseMatrix rightHandSide, bool overwrite)
		{
			if (object.ReferenceEquals(rightHandSide, null))
				throw new ArgumentNullException("rightHandSide");

			if (this.rowCount != columnCount)
				throw new MatrixNotSquareException();

			if (this.rowCount != rightHandSide.rowCount)
				throw new DimensionMismatchException(DimensionType.Row, "rightHandSide", DimensionType.Row);

			int info = 0;

			switch (structure)
			{
				case MatrixStructure.General:
					GeneralBandLUDecomposition generalDecomposition = new GeneralBandLUDecomposition(this, false);
					return generalDecomposition.SolveTranspose(rightHandSide, overwrite);
				case MatrixStructure.UpperTriangular:
				case MatrixStructure.LowerTriangular:
					if (this.GetDiagonal().AbsoluteMin() == 0)
						throw new Extreme.Mathematics.LinearAlgebra.MatrixSingularException();

					DenseMatrix result = rightHandSide;
					if (overwrite == false)
						result = rightHandSide.ToDenseMatrix();

					// Same as the non-transposed case, except the kernel is told to use the
					// transpose.
					CoreImplementations.Decompositions.BandTriangularSolve(triangleMode, TransposeOperation.Transpose, diagonalMode, rowCount,
						Bandwidth, result.columnCount, storage.Data, result.Storage, out info);
					
					return result;
				case MatrixStructure.Symmetric:
					BandCholeskyDecomposition choleskyDecomposition = 
						new BandCholeskyDecomposition(this, false);

					// For a symmetric matrix the transpose equals the matrix, so the plain solve
					// is used.
					if (choleskyDecomposition.TryDecompose())
						return choleskyDecomposition.Solve(rightHandSide, overwrite);

					generalDecomposition = 
						new GeneralBandLUDecomposition(ToGeneralBandMatrix(true), true);
					return generalDecomposition.Solve(rightHandSide, overwrite);

				default:
					GlobalBase.Unreachable();
					return null;
			}
		}

		/// <summary>
		/// Solves a non-singular system of linear equations for a vector of
		/// right hand sides, modifying the right hand side values.
		/// </summary>
		/// <param name="rightHandSide">The right hand side vector.</param>
		/// <param name="overwrite">Specifies whether to overwrite the contents of
		/// <i>rightHandSide</i> with the result of the computation.</param>
		/// <returns>The solution <i>x</i> of the system <c>T(A) * x = <i>rightHandSide</i></c>.</returns>
		/// <exception cref="MatrixNotSquareException">
		/// The matrix is not square.</exception>
		/// <exception cref="MatrixSingularException">
		/// The matrix is singular.</exception>
		/// <exception cref="DimensionMismatchException">
		/// The length of <i>rightHandSide</i> does not equal the number of columns in the matrix.</exception>
		public override DenseVector SolveTranspose(DenseVector rightHandSide, bool overwrite)
		{
			if (object.ReferenceEquals(rightHandSide, null))
				throw new ArgumentNullException("rightHandSide");

			if (this.columnCount != rightHandSide.Length)
				throw new DimensionMismatchException(DimensionType.Length,
					"rightHandSide", DimensionType.Column);

			switch (structure)
			{
				case MatrixStructure.General:
					GeneralBandLUDecomposition generalDecomposition = new GeneralBandLUDecomposition(this, false);
					return generalDecomposition.SolveTranspose(rightHandSide, overwrite);
				case MatrixStructure.UpperTriangular:
				case MatrixStructure.LowerTriangular:
					if (this.rowCount < this.columnCount)
						throw new DimensionMismatchException(StringResources.GetString("matrixNotSquareInstance"));
					if (this.GetDiagonal().AbsoluteMin() == 0)
						throw new Extreme.Mathematics.LinearAlgebra.MatrixSingularException();

					DenseVector result = rightHandSide;
					if (overwrite == false)
						result = (DenseVector)rightHandSide.Clone();
					TransposeOperation trans = TransposeOperation.Transpose;
					
					CoreImplementations.LinearAlgebra.BandTriangularSolveInPlace(triangleMode,
						trans, diagonalMode,
						columnCount, Bandwidth, this.Storage, result.Storage);
					return result;
				case MatrixStructure.Symmetric:
					BandCholeskyDecomposition choleskyDecomposition = 
						new BandCholeskyDecomposition(this, false);

					if (choleskyDecomposition.TryDecompose())
						return choleskyDecomposition.Solve(rightHandSide, overwrite);

					generalDecomposition = 
						new GeneralBandLUDecomposition(this.ToGeneralBandMatrix(true), true);
					return generalDecomposition.Solve(rightHandSide, overwrite);

				default:
					GlobalBase.Unreachable();
					return null;
			}
		}

		/// <summary>
		/// Computes the determinant of a square matrix.
		/// </summary>
		/// <returns>The determinant of the matrix.</returns>
		/// <exception cref="MatrixNotSquareException">
		/// The matrix is not square.</exception>
		public override double GetDeterminant()
		{
			if (rowCount != columnCount)
				throw new MatrixNotSquareException();

			switch (structure)
			{
				case MatrixStructure.General:
					GeneralBandLUDecomposition lu = new GeneralBandLUDecomposition(this, false);
					return lu.GetDeterminant();
				case MatrixStructure.UpperTriangular:
				case MatrixStructure.LowerTriangular:
					// The determinant of a triangular matrix is the product of its diagonal. With
					// a unit diagonal that product is 1.
					if (diagonalMode == MatrixDiagonal.UnitDiagonal)
						return 1;

					return this.GetDiagonal().Product();
				case MatrixStructure.Symmetric:
					BandCholeskyDecomposition cholesky =
						new BandCholeskyDecomposition(this, false);
					// Cholesky is used when the matrix is positive definite. Otherwise the
					// determinant comes from an LU decomposition.
					if (cholesky.TryDecompose())
						return cholesky.GetDeterminant();

					return GetLUDecomposition().GetDeterminant();

				default:
					GlobalBase.Unreachable();
					return double.NaN;
			}
		}

		/// <summary>
		/// Computes the inverse of a square matrix.
		/// </summary>
		/// <param name="overwrite">Specifies whether to overwrite the elements
		/// of the original matrix with the result.</param>
		/// <returns>The inverse of the original matrix.</returns>
		/// <exception cref="MatrixNotSquareException">
		/// The matrix is not square.</exception>
		/// <exception cref="MatrixSingularException">
		/// The matrix is singular.</exception>
		public override Matrix GetInverse(bool overwrite)
		{
			if (rowCount != columnCount)
				throw new MatrixNotSquareException();

			switch (structure)
			{
				case MatrixStructure.General:
					LUDecomposition lu = GetLUDecomposition(overwrite);
					return lu.GetInverse();
				case MatrixStructure.UpperTriangular:
				case MatrixStructure.LowerTriangular:
					return null;
				case MatrixStructure.Symmetric:
					BandCholeskyDecomposition choleskyDecomposition = 
						new BandCholeskyDecomposition(this, overwrite);

					// If Cholesky fails, the LU inverse is rewrapped as symmetric using its lower
					// triangle.
					if (choleskyDecomposition.TryDecompose())
						return choleskyDecomposition.GetInverse(true);

					lu = GetLUDecomposition(overwrite);
					DenseMatrix inverse = (DenseMatrix)lu.GetInverse(true);
					return Matrix.CreateSymmetric(inverse.rowCount, inverse.StorageArray, MatrixTriangle.Lower);

				default:
					GlobalBase.Unreachable();
					return null;
			}
		}

		/// <summary>
		/// Computes a value indicating whether the matrix is singular.
		/// </summary>
		/// <returns><c>true</c> if the matrix is singular; otherwise, <c>false</c>.</returns>
		public override bool IsSingular()
		{
			switch (structure)
			{
				case MatrixStructure.General:
					return false;
				case MatrixStructure.UpperTriangular:
				case MatrixStructure.LowerTriangular:
					return false;
				case MatrixStructure.Symmetric:
					BandCholeskyDecomposition choleskyDecomposition = 
						new BandCholeskyDecomposition(this, false);

					if (choleskyDecomposition.TryDecompose())
						return choleskyDecomposition.IsSingular();

					return false;

				default:
					GlobalBase.Unreachable();
					return false;
			}
		}

		/// <summary>
		/// Estimates the condition number of the matrix, i.e. the norm of the matrix times
		/// the norm of the inverse of the matrix.
		/// </summary>
		/// <returns>An estimate for the condition number.</returns>
		public override double EstimateConditionNumber()
		{
			switch (structure)
			{
				case MatrixStructure.General:
					LUDecomposition lu = GetLUDecomposition();
					return lu.EstimateConditionNumber();
				case MatrixStructure.UpperTriangular:
				case MatrixStructure.LowerTriangular:
					return double.NaN;
				case MatrixStructure.Symmetric:
					BandCholeskyDecomposition choleskyDecomposition = 
						new BandCholeskyDecomposition(this, false);

					if (choleskyDecomposition.TryDecompose())
						return choleskyDecomposition.EstimateConditionNumber();

					// Falls back to a dense copy when the symmetric band is not positive definite.
					return this.ToDenseMatrix().EstimateConditionNumber();

				default:
					GlobalBase.Unreachable();
					return double.NaN;
			}
		}
		#endregion
		#region ISerializable Members

		/// <summary>
		/// When overridden in a derived class, sets the <see cref="SerializationInfo"/>
		/// with information about the exception.
		/// </summary>
		/// <param name="info">The <see cref="SerializationInfo"/> that holds the serialized
		/// object data about the exception being thrown.</param>
		/// <param name="context">The <see cref="StreamingContext"/> that contains contextual
		/// information about the source or destination.</param>
		[SecurityPermission(SecurityAction.LinkDemand,
			 Flags = SecurityPermissionFlag.SerializationFormatter)]
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			if (object.ReferenceEquals(info, null))
				throw new ArgumentNullException("info");

			base.GetObjectData(info, context);

			// The key names here must match those read by the serialization constructor. The
			// leading dimension is not written and is rebuilt from kl, ku and the structure.
			info.AddValue("uplo", (int)this.triangleMode);
			info.AddValue("diag", (int)this.diagonalMode);

			info.AddValue("values", this.storage.Data.Values,
				this.storage.Data.Values.GetType());
			info.AddValue("offset", this.storage.Data.Offset);

			info.AddValue("kl", LowerBandwidth);
			info.AddValue("ku", this.upperBandwidth);
			info.AddValue("structure", (int)this.structure);
		}

		internal Array2D<double> Storage
		{
			get
			{
				return storage.Data;
			}
		}

		double[] IDoubleStorage.StorageArray
		{
			get
			{
				return storage.Data.Values;
			}
		}

		int IDoubleStorage.StorageOffset
		{
			get
			{
				return storage.Data.Offset;
			}
		}

		int IDoubleStorage.StorageIncrement
		{
			get
			{
				// The increment between consecutive storage columns is the band leading dimension,
				// not the row count.
				return storage.Data.LeadingDimension;
			}
		}

		#endregion

		#endregion

		#endregion

		/// <summary>
		/// Shown in the debugger in place of the raw fields. It lists rows, columns, bandwidths and
		/// shape flags.
		/// </summary>
		private class DebugView
		{
			private BandMatrix matrix;

			public DebugView(BandMatrix matrix)
			{
				this.matrix = matrix;
			}

			public RowCollection Rows
			{
				get
				{
					return matrix.Rows;
				}
			}

			public ColumnCollection Columns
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
