/*
 * Presents a real matrix and an optional imaginary matrix as one complex matrix, holding
 * references to the two parts rather than copies of their elements. Reads combine the elements at
 * the same position from both parts, and writes split a value back into them. A null imaginary
 * part stands for zeros, and such a matrix then accepts only values with a zero imaginary
 * component. Rows, columns, diagonals, submatrices and transposes are built by running the same
 * operation on each part and wrapping the results in a new composed object. Serialization stores
 * the two parts under their own keys.
 */
using System;
using System.Data;
using System.Runtime.Serialization;
using System.Security.Permissions;

namespace Extreme.Mathematics.LinearAlgebra.Complex
{
	/// <summary>
	/// Represents a complex matrix that is composed of real and an imaginary part
	/// matrix.
	/// </summary>
	/// <remarks>
	/// <para>
	///		Please note that All change made to the underlying real and
	///		imaginary element matrices will influence the composed matrix object too.
	/// </para>
	/// </remarks>
	[Serializable]
	public sealed class ComposedComplexMatrix : ComplexMatrix, ICloneable, ISerializable
	{
		/// <summary>
		/// Real part; it also fixes the row and column counts.
		/// </summary>
		private Matrix re;
		/// <summary>
		/// Imaginary part, or null when there is none; the members that use it check for null
		/// first.
		/// </summary>
		private Matrix im;

		/// <summary>
		/// Initializes a new instance from the real and imaginary matrix of
		/// a given composed matrix.
		/// </summary>
		/// <param name="realPart">The real part of the new matrix.</param>
		/// <param name="imaginaryPart">The imaginary part of the new matrix.</param>
		/// <exception cref="ArgumentNullException"><paramref name="realPart"/>
		/// is a null reference.
		/// </exception>
		/// <exception cref="DimensionMismatchException">
		/// <para><paramref name="realPart"/> and <paramref name="imaginaryPart"/>
		/// differ is the number of rows.
		/// </para>
		/// <para>- or -</para>
		/// <para><paramref name="realPart"/> and <paramref name="imaginaryPart"/>
		/// differ is the number of columns.
		/// </para>
		/// </exception>
		public ComposedComplexMatrix(Matrix realPart, Matrix imaginaryPart)
			: base(0, 0)
		{
			if (object.ReferenceEquals(realPart, null))
				throw new ArgumentNullException("realPart");

			// Only the real part is required; a null imaginary part skips the dimension checks.
			if (!object.ReferenceEquals(imaginaryPart, null))
			{
				if (realPart.RowCount != imaginaryPart.RowCount)
					throw ThrowHelper.RowCountMismatch(
						"realPart", "imaginaryPart");
				if (realPart.ColumnCount != imaginaryPart.ColumnCount)
					throw ThrowHelper.ColumnCountMismatch(
						"realPart", "imaginaryPart");
			}

			this.re = realPart;
			this.im = imaginaryPart;

			// The base constructor was given 0 x 0, so the real part's dimensions are set here
			// afterwards.
			this.rowCount = realPart.RowCount;
			this.columnCount = realPart.ColumnCount;
		}

		private ComposedComplexMatrix(
			SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			if (object.ReferenceEquals(info, null))
				throw new ArgumentNullException("info");

			// Reads the keys written by GetObjectData; the imaginary entry may come back null.
			this.re = (Matrix)info.GetValue("realPart", typeof(Matrix));
			this.im = (Matrix)info.GetValue("imaginaryPart", typeof(Matrix));
		}

		#region Public Properties

		public override bool IsElementWritable(int row, int column)
		{
			if (row < 0 || row >= this.RowCount)
				throw new ArgumentOutOfRangeException("row");
			if (column < 0 || column >= this.ColumnCount)
				throw new ArgumentOutOfRangeException("column");

			// An element is writable only if every part that is present can take a write at that
			// position.
			return re.IsElementWritable(row, column) && (object.ReferenceEquals(im, null)
				|| im.IsElementWritable(row, column));
		}
		#endregion

		#region Public Methods
		public override DoubleComplex GetValue(int row, int column)
		{
			// Index checks are left to the real part's GetValue.
			double re = this.re.GetValue(row, column);

			if (object.ReferenceEquals(im, null))
				return new DoubleComplex(re);
			else
				return new DoubleComplex(re, im.GetValue(row, column));
		}

		public override void SetValue(DoubleComplex value, int row, int column)
		{
			if (object.ReferenceEquals(im, null))
			{
				// Without an imaginary part there is nowhere to store a nonzero imaginary
				// component, so 3 + 0i is stored while 3 + 1i throws.
				if (value.Im != 0)
					throw new ComponentReadOnlyException();

				re.SetValue(value.Re, row, column);
			}
			else
			{
				// The real part is written before the imaginary one, so if the second write
				// throws, the real change stays in place.
				re.SetValue(value.Re, row, column);
				im.SetValue(value.Im, row, column);
			}
		}

		public override ComplexVector GetDiagonal(int index)
		{
			// The diagonal is composed from the parts' diagonals taken with the same index.
			if (object.ReferenceEquals(im, null))
				return new ComposedComplexVector(
					re.GetDiagonal(index), (Vector)null);
			else
				return new ComposedComplexVector(
					re.GetDiagonal(index),
					im.GetDiagonal(index));
		}
		public override void CloneData()
		{
			re.CloneData();
			if (!object.ReferenceEquals(im, null))
				im.CloneData();
		}

		public override ComplexVector GetRow(int row, int startColumn,
			int endColumn, int columnStride)
		{
			Vector real;

			if (row < 0 || row >= this.RowCount)
				throw new ArgumentOutOfRangeException("row");
			if (startColumn < 0 || startColumn >= this.ColumnCount)
				throw new ArgumentOutOfRangeException("startColumn");
			if (endColumn < 0 || endColumn >= this.ColumnCount)
				throw new ArgumentOutOfRangeException("endColumn");

			// Both parts receive the same range and stride so that their elements line up.
			real = re.GetRow(row, startColumn, endColumn, columnStride);

			if (object.ReferenceEquals(im, null))
				return new ComposedComplexVector(real, (Vector)null);
			else
				return new ComposedComplexVector(
					real,
					im.GetRow(row, startColumn, endColumn, columnStride));
		}

		public override ComplexVector GetColumn(int column, int startRow,
			int endRow, int rowStride)
		{
			Vector real;

			if (column < 0 || column >= this.ColumnCount)
				throw new ArgumentOutOfRangeException("column");
			if (startRow < 0 || startRow >= this.RowCount)
				throw new ArgumentOutOfRangeException("startRow");
			if (endRow < 0 || endRow >= this.RowCount)
				throw new ArgumentOutOfRangeException("endRow");

			real = re.GetColumn(column, startRow, endRow, rowStride);

			if (object.ReferenceEquals(im, null))
				return new ComposedComplexVector(real, (Vector)null);
			else
				return new ComposedComplexVector(
					real,
					im.GetColumn(column, startRow, endRow, rowStride));
		}
		public override ComplexMatrix GetSubmatrix(int startRow, int endRow,
			int rowStride, int startColumn, int endColumn, int columnStride,
			TransposeOperation transposeOperation)
		{
			Matrix realSubmatrix;
			Matrix imagSubmatrix;

			if (startRow < 0 || startRow >= this.RowCount)
				throw new ArgumentOutOfRangeException("startRow");
			if (endRow < 0 || endRow >= this.RowCount)
				throw new ArgumentOutOfRangeException("endRow");
			if (startColumn < 0 || startColumn >= this.ColumnCount)
				throw new ArgumentOutOfRangeException("startColumn");
			if (endColumn < 0 || endColumn >= this.ColumnCount)
				throw new ArgumentOutOfRangeException("endColumn");

			// The transpose operation is passed to both parts; for the real part conjugation
			// changes nothing.
			realSubmatrix = re.GetSubmatrix(
				startRow, endRow, rowStride, startColumn, endColumn,
				columnStride, transposeOperation);

			if (object.ReferenceEquals(im, null))
				return new ComposedComplexMatrix(realSubmatrix, (Matrix)null);

			imagSubmatrix = im.GetSubmatrix(
				startRow, endRow, rowStride, startColumn, endColumn,
				columnStride, transposeOperation);

			// Conjugation negates only the imaginary component, so the negation is applied to a
			// clone rather than to imagSubmatrix itself.
			if (transposeOperation == TransposeOperation.Conjugate
				|| transposeOperation == TransposeOperation.ConjugateTranspose)
			{
				imagSubmatrix = imagSubmatrix.Clone().Multiply(-1);
			}

			return new ComposedComplexMatrix(realSubmatrix, imagSubmatrix);
		}
		public override ComplexMatrix Transpose()
		{
			// Transposing each part separately gives the transpose of the whole, with no
			// conjugation applied.
			Matrix transposedRe = re.Transpose();
			if (object.ReferenceEquals(im, null))
				return new ComposedComplexMatrix(transposedRe, (Matrix)null);
			else
				return new ComposedComplexMatrix(transposedRe, im.Transpose());
		}
		#endregion

		/// <summary>
		/// Writes the base data first and then both parts; a null imaginary part is stored as null.
		/// </summary>
		[SecurityPermission(SecurityAction.LinkDemand, SerializationFormatter=true)]
		public override void GetObjectData(
			SerializationInfo info, StreamingContext context)
		{
			if (object.ReferenceEquals(info, null))
				throw new ArgumentNullException("info");

			base.GetObjectData(info, context);

			info.AddValue("realPart", re, typeof(Matrix));
			info.AddValue("imaginaryPart", im, typeof(Matrix));
		}

		#region ICloneable Members
		object ICloneable.Clone()
		{
			// The clone is produced by ToDenseMatrix rather than as another ComposedComplexMatrix.
			return this.ToDenseMatrix();
		}
		#endregion
	}

}
