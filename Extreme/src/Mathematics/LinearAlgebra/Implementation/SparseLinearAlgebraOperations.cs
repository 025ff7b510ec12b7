namespace Extreme.Mathematics.LinearAlgebra.Implementation
{
	using System;

	using Extreme.Collections;

    /// <summary>
    /// 
    /// Serial .NET implementation of SparseLinearAlgebraOperations.
    /// </summary>
	public abstract class SparseLinearAlgebraOperations:  
        Extreme.Mathematics.Implementation.SparseLinearAlgebraOperations<double, DoubleComplex>
    {
		protected SparseLinearAlgebraOperations()
		{
		}

		#region Real operations

        /// <summary>
        /// Computes the dot product of x with a selection from y according to
        /// the selections indicated by indx.
        /// </summary>
        /// <param name="n">
        /// Number of elements in the vector.
        /// </param>
        /// <param name="x">
        /// Sparse vector. Array of <c>n</c> elements.
        /// </param>
        /// <param name="indx">
        /// Integer array of <c>n</c> elements. Specifies the indices of elements
        /// in <paramref name="y"/> to include in the calculation.
        /// </param>
        /// <param name="y">
        /// Vector.
        /// </param>
        /// <returns>
        /// The dot product of <paramref name="x"/> with the elements of
        /// <paramref name="y"/> specified by <paramref name="indx"/>.
        /// </returns>
        /// <remarks>
        /// <para>
        /// Let <c>k</c> be the greatest value in <paramref name="indx"/>. Then either
        /// <c>n</c> must equal <c>k</c> or <c>n</c> must be <c>k+1</c> and
        /// element <c>k+1</c> of <paramref name="indx"/> equal to zero.
        /// </para>
        /// <para>
        /// <paramref name="indx"/> contains all indices that have non-zero
        /// values in <paramref name="x"/>. Zeros are added to <paramref name="indx"/>
        /// to add convenience when <paramref name="y"/> is a matrix product.
        /// In that case, the computation can be arranged with the outer loop
        /// on the columns of the matrix, and the semi-product can be
        /// computed across the rows of the matrix.
        /// </para>
        /// </remarks>
		public override double DotProduct(int n, Array1D<double> x, Array1D<int> indx, ArraySlice<double> y)
		{
			// The null checks run before any element is read, so the caller gets an
			// ArgumentNullException naming the argument rather than a failure partway through the
			// loop.
			if (object.ReferenceEquals(x, null))
				throw new ArgumentNullException("x");
			if (object.ReferenceEquals(indx, null))
				throw new ArgumentNullException("indx");
			if (object.ReferenceEquals(y, null))
				throw new ArgumentNullException("y");

			double product = 0.0;
			// With n zero or negative the loop does not run and the result is 0. Bounds are not
			// checked here, so an index outside y fails in y's indexer instead.
			for (int i = 0; i < n; i++)
			{
				int j = indx[i];
				// x[i] pairs with y[indx[i]], not with y[i]. With x = {2, 3} and indx = {4, 1},
				// the result is 2*y[4] + 3*y[1]. A padding index of zero adds x[i]*y[0], which
				// contributes nothing only when that x[i] is zero.
				product = product + x[i] * y[j];
			}

			return product;
		}


        /// <summary>
        /// Multiplies the vector <c>x</c> with the scalar <c>alpha</c> and adds the
        /// product componentwise to <c>y</c>.
        /// </summary>
        /// <param name="n">
        /// Number of elements in the vector.
        /// </param>
        /// <param name="alpha">
        /// Scalar coefficient.
        /// </param>
        /// <param name="x">
        /// Vector.
        /// </param>
        /// <param name="indx">
        /// Integer array indicating the indices in <c>y</c> to add to.
        /// </param>
        /// <param name="y">
        /// Operand and destination vector.
        /// </param>
        /// <remarks>
        /// <para>
        /// Let <c>k</c> be the greatest value in <c>indx</c>. Then either
        /// <c>n</c> must equal <c>k</c> or <c>n</c> must be <c>k+1</c> and
        /// element <c>k+1</c> of <c>indx</c> equal to zero.
        /// </para>
        /// <para>
        /// <c>indx</c> contains all indices that have non-zero
        /// values in <c>x</c>. Zeros are added to <c>indx</c>
        /// to add convenience when <c>y</c> is a matrix product.
        /// In that case, the computation can be arranged with the outer loop
        /// on the columns of the matrix, and the sum can be
        /// computed across the rows of the matrix.
        /// </para>
        /// </remarks>
		public override void ScaleAndAddInPlace(int n, double alpha, Array1D<double> x, Array1D<int> indx, ArraySlice<double> y)
		{
			if (object.ReferenceEquals(x, null))
				throw new ArgumentNullException("x");
			if (object.ReferenceEquals(indx, null))
				throw new ArgumentNullException("indx");
			if (object.ReferenceEquals(y, null))
				throw new ArgumentNullException("y");

			// With n zero or negative the loop does not run and y stays untouched. Neither n nor
			// the indices are checked against the lengths of x, indx or y, so an out-of-range
			// value fails only when the indexer does.
			for (int i = 0; i < n; i++)
			{
				int ix = indx[i];
				// A repeated index adds into the same element of y more than once. The padding
				// zeros in indx land on y[0], so each padded x value must be zero to leave y[0]
				// unchanged.
				y[ix] = y[ix] + alpha * x[i];
			}
		}


		/// <summary>
		/// Computes c = alpha*op(A)*b + beta*c in place, where A is the sparse matrix and op is
		/// given by transA. Structure, triangle and diagonal settings are handed on unchanged and
		/// not checked here.
		/// </summary>
		public override void MultiplyAndAddInPlace(
			TransposeOperation transA,
			int m, int n, int k,
			double alpha,
			MatrixStructure structure,
			MatrixTriangle storageTriangle,
			MatrixDiagonal matrixDiagonal,
			double[] a, int[] aRows, int[] aPointerB, int[] aPointerE,
			Array2D<double> b,
			double beta, Array2D<double> c)
		{
			// Skips the work when the result is fixed: with m or n zero, c has no entries to
			// touch, and with alpha 0 and beta 1 the update c = alpha*op(A)*b + beta*c leaves c
			// exactly as it is. Any other pair, such as alpha 0 with beta 0, still goes through so
			// that c gets scaled or cleared.
			if (m == 0 || n == 0 || (alpha == 0 && beta == 1))
				return;

			// The sparse matrix is passed as its values in a, the row index of each value in
			// aRows, and the start and end of each column's run in aPointerB and aPointerE.
			// Neither the arrays nor their lengths are checked here, so a caller's inconsistent
			// pointers reach the kernel as they are.
			ManagedSparseLinearAlgebraOperations.ManagedMultiplyAndAddInPlace(
				transA, m, n, k, alpha, structure, storageTriangle, matrixDiagonal,
				a, aRows, aPointerB, aPointerE, b, beta, c);
		}


		#endregion


		#region Complex operations

        /// <summary>
        /// Computes the dot product of x with a selection from y according to
        /// the selections indicated by indx.
        /// </summary>
        /// <param name="n">
        /// Number of elements in the vector.
        /// </param>
        /// <param name="x">
        /// Sparse vector. Array of <c>n</c> elements.
        /// </param>
        /// <param name="indx">
        /// Integer array of <c>n</c> elements. Specifies the indices of elements
        /// in <paramref name="y"/> to include in the calculation.
        /// </param>
        /// <param name="y">
        /// Vector.
        /// </param>
        /// <returns>
        /// The dot product of <paramref name="x"/> with the elements of
        /// <paramref name="y"/> specified by <paramref name="indx"/>.
        /// </returns>
        /// <remarks>
        /// <para>
        /// Let k be the greatest value in <paramref name="indx"/>. Then either
        /// <paramref name="n"/> must equal <c>k</c> or <paramref name="n"/> must be <c>k+1</c> and
        /// element <c>k+1</c> of indx equal to zero.
        /// </para>
        /// <para>
        /// <paramref name="indx"/> contains all indices that have non-zero
        /// values in <paramref name="x"/>. Zeros are added to <paramref name="indx"/>
        /// to add convenience when <paramref name="y"/> is a matrix product.
        /// In that case, the computation can be arranged with the outer loop
        /// on the columns of the matrix, and the semi-product can be
        /// computed across the rows of the matrix.
        /// </para>
        /// </remarks>
		public override DoubleComplex DotProduct(int n, Array1D<DoubleComplex> x, Array1D<int> indx, ArraySlice<DoubleComplex> y)
		{
			if (object.ReferenceEquals(x, null))
				throw new ArgumentNullException("x");
			if (object.ReferenceEquals(indx, null))
				throw new ArgumentNullException("indx");
			if (object.ReferenceEquals(y, null))
				throw new ArgumentNullException("y");

			// The real 0.0 becomes the complex zero, so an empty selection returns zero just as
			// the real overload does.
			DoubleComplex product = 0.0;
			for (int i = 0; i < n; i++)
			{
				int j = indx[i];
				// The x entries are not conjugated, so this is the plain bilinear sum of
				// x[i]*y[indx[i]] and not the Hermitian inner product.
				product = product + x[i] * y[j];
			}

			return product;
		}


        /// <summary>
        /// Multiplies the vector <c>x</c> with the scalar <c>alpha</c> and adds the
        /// product componentwise to <c>y</c>.
        /// </summary>
        /// <param name="n">
        /// Number of elements in the vector.
        /// </param>
        /// <param name="alpha">
        /// Scalar coefficient.
        /// </param>
        /// <param name="x">
        /// Vector.
        /// </param>
        /// <param name="indx">
        /// Integer array indicating the indices in <c>y</c> to add to.
        /// </param>
        /// <param name="y">
        /// Operand and destination vector.
        /// </param>
        /// <remarks>
        /// <para>
        /// Let <c>k</c> be the greatest value in <c>indx</c>. Then either
        /// <c>n</c> must equal <c>k</c> or <c>n</c> must be <c>k+1</c> and
        /// element <c>k+1</c> of <c>indx</c> equal to zero.
        /// </para>
        /// <para>
        /// <c>indx</c> contains all indices that have non-zero
        /// values in <c>x</c>. Zeros are added to <c>indx</c>
        /// to add convenience when <c>y</c> is a matrix product.
        /// In that case, the computation can be arranged with the outer loop
        /// on the columns of the matrix, and the sum can be
        /// computed across the rows of the matrix.
        /// </para>
        /// </remarks>
		public override void ScaleAndAddInPlace(int n, DoubleComplex alpha, Array1D<DoubleComplex> x, Array1D<int> indx, ArraySlice<DoubleComplex> y)
		{
			if (object.ReferenceEquals(x, null))
				throw new ArgumentNullException("x");
			if (object.ReferenceEquals(indx, null))
				throw new ArgumentNullException("indx");
			if (object.ReferenceEquals(y, null))
				throw new ArgumentNullException("y");

			for (int i = 0; i < n; i++)
			{
				int ix = indx[i];
				// This follows the real overload: repeated indices add more than once, and the
				// complex product alpha*x[i] is added with no conjugation.
				y[ix] = y[ix] + alpha * x[i];
			}
		}		

		#endregion
	}
}
