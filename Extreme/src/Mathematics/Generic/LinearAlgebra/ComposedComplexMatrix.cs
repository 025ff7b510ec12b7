namespace Extreme.Mathematics.Generic.LinearAlgebra
{
    using System;

    using Extreme;

    #region Using directives

    using System.Runtime.CompilerServices;
    using System.Runtime.Serialization;
    using System.Security.Permissions;

    using Extreme.Mathematics;
    using Extreme.Mathematics.LinearAlgebra;

    #endregion

    /// <summary>
    /// Represents a complex matrix as a pair of real and an imaginary matrices.
    /// </summary>
    /// <typeparam name="T">The number type of the matrix.</typeparam>
    /// <remarks>
    /// It is possible to construct a <see cref="ComposedComplexMatrix{T}">ComposedComplexMatrix</see>
    /// where <see cref="IsReal">IsReal</see> is <c>false</c>, but where the imaginary part is equal
    /// to zero, for example:
    /// <example language="C#">
    ///   m1 = new ComposedComplexMatrix(m2, Matrix&lt;Double&gt;.Zeros(m2.RowCount, m2.ColumnCount));
    /// </example>
    /// If such situations can occur, the methods <see cref="IsReal">IsReal</see>
    /// should be prepared for this and take apropriate actions.
    /// </remarks>
    [Serializable]
    public sealed class ComposedComplexMatrix<T> : Matrix<Complex<T>>, ICloneable, ISerializable
    {
        #region Private fields

        /// <summary>
        /// im may be null, which stands for a purely real matrix; every member checks for that
        /// case.
        /// </summary>
        private Matrix<T> re;
        private Matrix<T> im;

        #endregion

        #region Constructors

        /// <summary>
        /// Initializes a new instance of the <see cref="ComposedComplexMatrix{T}"/> class.
        /// </summary>
        /// <param name="realPart">A matrix with the real part of the complex elements.</param>
        /// <param name="imaginaryPart">A matrix with the imaginary part of the complex elements.</param>
        public ComposedComplexMatrix(Matrix<T> realPart, Matrix<T> imaginaryPart)
            : base(0, 0, ArrayAttributes.Default | ArrayAttributes.Full)
        {
            // Only the real part is required. A non-null imaginary part must match its dimensions.
            if (ReferenceEquals(realPart, null))
                throw new ArgumentNullException("realPart");
            if (!ReferenceEquals(imaginaryPart, null))
                realPart.CheckSameDimensions("realPart", imaginaryPart, "imaginaryPart");

            re = realPart;
            im = imaginaryPart;

            RowCount = realPart.RowCount;
            ColumnCount = realPart.ColumnCount;

            // The structure is taken from the real part unless the two parts differ, in which case
            // the matrix is General.
            MatrixStructure structure = (!ReferenceEquals(im, null) && im.Structure != re.Structure)
                ? MatrixStructure.General : re.Structure;
            Attributes = ArrayAttributes.FromStructure(structure);
        }

        private ComposedComplexMatrix(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            if (ReferenceEquals(info, null))
                throw new ArgumentNullException("info");

            // The keys must match those written in GetObjectData.
            re = (Matrix<T>)info.GetValue("realPart", typeof(Matrix<T>));
            im = (Matrix<T>)info.GetValue("imaginaryPart", typeof(Matrix<T>));
        }
        #endregion

        #region Public methods

        /// <summary>
        /// Determines whether an element in the matrix can be written to.
        /// </summary>
        /// <param name="row">The row index.</param>
        /// <param name="column">The column index.</param>
        /// <returns>
        /// <c>true</c> if the element is writable; otherwise, <c>false</c>.
        /// </returns>
        /// <exception cref="IndexOutOfRangeException">
        /// <para><paramref name="row"/> is less than 0, or greater than or equal to 
        /// <see cref="LinearOperator{T}.RowCount">RowCount</see>.</para>
        /// <para>- or -</para>
        /// <para><paramref name="column"/> is less than 0, or greater than or equal to 
        /// <see cref="LinearOperator{T}.ColumnCount">ColumnCount</see>.</para>
        /// </exception>
        /// <remarks>
        /// <para>If the value of the imaginary part can be modified, the element is writable.
        /// Otherwise, the element is read-only, and setting its value will require the
        /// replacement of the imaginary part with an appropriate matrix. As an example, if
        /// the imaginary part is a <see cref="T:ZeroMatrix`1">ZeroMatrix</see>, its write protection will
        /// need to be removed first, in order to be able to set its value. Another example
        /// is the case when the imaginary part is a <see cref="SymmetricMatrix{T}"/>; in this
        /// case, the lower and upper triangular part cannot be modified independently.
        /// </para>
        /// </remarks>
        public override bool IsElementWritable(int row, int column)
        {
            CheckRowIndex(row);
            CheckColumnIndex(column);

            // An element is writable only if both parts accept writes at that position.
            return re.IsElementWritable(row, column) && (ReferenceEquals(im, null) || im.IsElementWritable(row, column));
        }

        /// <summary>
        /// Gets an element in the matrix.
        /// </summary>
        /// <param name="row">The row index.</param>
        /// <param name="column">The column index.</param>
        /// <returns>
        /// The value of the element at <c>[row, column]</c>.
        /// </returns>
        public override Complex<T> GetValue(int row, int column)
        {
            T r = re.GetValue(row, column);
            if (ReferenceEquals(im, null))
                return new Complex<T>(r);
            else
                return new Complex<T>(r, im.GetValue(row, column));
        }

        /// <summary>
        /// Sets an element in the matrix.
        /// </summary>
        /// <param name="value">The new value of the element.</param>
        /// <param name="row">The row index.</param>
        /// <param name="column">The column index.</param>
        /// <exception cref="IndexOutOfRangeException">
        /// <para><paramref name="row"/> is less than 0, or greater than or equal to 
        /// <see cref="LinearOperator{T}.RowCount">RowCount</see>.</para>
        /// <para>- or -</para>
        /// <para><paramref name="column"/> is less than 0, or greater than or equal to 
        /// <see cref="LinearOperator{T}.ColumnCount">ColumnCount</see>.</para>
        /// </exception>
        public override void SetValue(Complex<T> value, int row, int column)
        {
            if (ReferenceEquals(im, null))
            {
                // With no imaginary part, only values with zero imaginary component can be stored.
                if (!value.IsReal)
                    throw new ComponentReadOnlyException();
                re.SetValue(value.Re, row, column);
            }
            else
            {
                // The real part is written first, so it is already changed if writing the
                // imaginary part throws.
                re.SetValue(value.Re, row, column);
                im.SetValue(value.Im, row, column);
            }
        }

        /// <summary>
        /// Gets a vector that allows access to the elements along the specified
        /// diagonal of the matrix.
        /// </summary>
        /// <param name="index">The index of the diagonal.</param>
        /// <param name="intent">
        /// A value that indicates whether the access to the diagonal will be read/write, 
        /// read-only, or write-only.
        /// </param>
        /// <returns>A vector that traverses the specified diagonal.</returns>
        public override Vector<Complex<T>> GetDiagonal(int index, Intent intent)
        {
            if (ReferenceEquals(im, null))
                return new ComposedComplexVector<T>(re.GetDiagonal(index), null);
            else
                return new ComposedComplexVector<T>(re.GetDiagonal(index), im.GetDiagonal(index));
        }

        #endregion

        #region Public properties

        /// <summary>
        /// Gets a value that indicates whether the matrix is sparse.
        /// </summary>
        public override bool IsSparse
        {
            get { return re.IsSparse && (ReferenceEquals(im, null) || im.IsSparse); }
        }

        #endregion

        #region Public methods

        /// <summary>
        /// Clones data in all arrays of the operator.
        /// </summary>
        public override void CloneData()
        {
            re.CloneData();
            if (!ReferenceEquals(im, null))
                im.CloneData();
        }

        #endregion

        #region Row, column and submatrix access

        /// <summary>
        /// Gets a vector that traverses part of the specified row.
        /// </summary>
        public override Vector<Complex<T>> GetRow(int row, int startColumn, int endColumn, int columnStride, Intent intent)
        {
            if (row < 0 || row >= RowCount)
                throw new ArgumentOutOfRangeException("row");
            if (startColumn < 0 || startColumn >= ColumnCount)
                throw new ArgumentOutOfRangeException("startColumn");
            if (endColumn < 0 || endColumn >= ColumnCount)
                throw new ArgumentOutOfRangeException("endColumn");

            Vector<T> reVector = re.GetRow(row, startColumn, endColumn, columnStride);

            if (ReferenceEquals(im, null))
                return new ComposedComplexVector<T>(reVector, null);
            else
                return new ComposedComplexVector<T>(reVector, im.GetRow(row, startColumn, endColumn, columnStride));
        }

        /// <summary>
        /// Gets a vector that traverses part of the specified column.
        /// </summary>
        public override Vector<Complex<T>> GetColumn(int column, int startRow, int endRow, int rowStride, Intent intent)
        {
            if (column < 0 || column >= ColumnCount)
                throw new ArgumentOutOfRangeException("column");
            if (startRow < 0 || startRow >= RowCount)
                throw new ArgumentOutOfRangeException("startRow");
            if (endRow < 0 || endRow >= RowCount)
                throw new ArgumentOutOfRangeException("endRow");

            Vector<T> reVector = re.GetColumn(column, startRow, endRow, rowStride);

            if (ReferenceEquals(im, null))
                return new ComposedComplexVector<T>(reVector, null);
            else
                return new ComposedComplexVector<T>(reVector, im.GetColumn(column, startRow, endRow, rowStride));
        }

        /// <summary>
        /// Gets a submatrix of the matrix.
        /// </summary>
        public override Matrix<Complex<T>> GetSubmatrix(int startRow, int endRow, int rowStride, 
            int startColumn, int endColumn, int columnStride, TransposeOperation transposeOperation)
        {
            if (startRow < 0 || startRow >= RowCount)
                throw new ArgumentOutOfRangeException("startRow");
            if (endRow < 0 || endRow >= RowCount)
                throw new ArgumentOutOfRangeException("endRow");
            if (startColumn < 0 || startColumn >= ColumnCount)
                throw new ArgumentOutOfRangeException("startColumn");
            if (endColumn < 0 || endColumn >= ColumnCount)
                throw new ArgumentOutOfRangeException("endColumn");

            Matrix<T> reSubmatrix = re.GetSubmatrix(startRow, endRow, rowStride, startColumn, endColumn, columnStride, transposeOperation);
            if (ReferenceEquals(im, null))
                return new ComposedComplexMatrix<T>(reSubmatrix, null);
            else
            {
                Matrix<T> imSubmatrix = im.GetSubmatrix(startRow, endRow, rowStride, startColumn, endColumn, columnStride, transposeOperation);
                // Conjugation negates the imaginary part. It is cloned first so the stored
                // imaginary matrix is left unchanged.
                if (transposeOperation == TransposeOperation.Conjugate ||
                    transposeOperation == TransposeOperation.ConjugateTranspose)
                    imSubmatrix = imSubmatrix.Clone().MultiplyInPlace(Operations<T>.MinusOne);
                return new ComposedComplexMatrix<T>(reSubmatrix, imSubmatrix);
            }
        }

        /// <summary>
        /// Returns the transpose of the matrix.
        /// </summary>
        /// <remarks>
        /// The transpose is computed by creating an object of the same type as
        /// the original matrix, and populating it with the new element values.
        /// The original matrix is left unchanged.
        /// </remarks>
        public override Matrix<Complex<T>> Transpose()
        {
            Matrix<T> reT = re.Transpose();
            if (ReferenceEquals(im, null))
                return new ComposedComplexMatrix<T>(reT, null);
            else
                return new ComposedComplexMatrix<T>(reT, im.Transpose());
        }

        #endregion

        #region ISerializable Members

        /// <summary>
		/// Populates a <see cref="SerializationInfo"/> with the data needed to serialize the target object.
		/// </summary>
		/// <param name="info">
		/// The <see cref="SerializationInfo"/> to populate with data.
		/// </param>
		/// <param name="context">
		/// The destination for this serialization.
		/// </param>
		/// <exception cref="ArgumentNullException">
		/// <para>The <paramref name="info"/> argument is null.</para>
		/// </exception>
		[SecurityPermission(SecurityAction.LinkDemand, SerializationFormatter = true)]
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            if (ReferenceEquals(info, null))
                throw new ArgumentNullException("info");

            base.GetObjectData(info, context);

            // These keys are read back by the serialization constructor.
            info.AddValue("realPart", re, typeof(Matrix<T>));
            info.AddValue("imaginaryPart", im, typeof(Matrix<T>));
        }
        #endregion

        #region ICloneable Methods

        object ICloneable.Clone()
        {
            // Returns a dense copy rather than a ComposedComplexMatrix, so later changes to either
            // part do not show up in the clone.
            return ToDenseMatrix();
        }
        #endregion
    }
}
