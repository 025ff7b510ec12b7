using System;
using System.Collections.ObjectModel;

using Extreme.Collections;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme.Mathematics.Generic.LinearAlgebra
{
  /// <summary>
  /// Represents the LU factorization of a square matrix.
  /// </summary>
  /// <typeparam name="T">The type of the matrix elements.</typeparam>
  /// <remarks>
  /// <token>safethread</token>
  /// </remarks>
  public class LUDecomposition<T> : Decomposition<T>
  {
    /// <summary>
    /// The row and column permutations, the two triangular factors and the cached factor list stay
    /// null until Decompose or FromFactors assigns them.
    /// </summary>
    private Permutation rowPermutationField;
    private Permutation columnPermutationField;
    private Matrix<T> lowerTriangularFactorField;
    private Matrix<T> upperTriangularFactorField;
    private ReadOnlyCollection<Matrix<T>> factorsField;



    /// <summary>
    /// Initializes a new instance of the <see cref="LUDecomposition{T}"/> class.
    /// </summary>
    /// <param name="matrix">The base matrix.</param>
    /// <param name="overwriteBaseMatrix">
    /// <c>true</c> if decomposition of <paramref name="matrix" /> may be overwritten
    /// by this object; <c>false</c> if it must be copied before it is decomposed.
    /// </param>
    /// <exception cref="System.ArgumentNullException">
    /// <paramref name="matrix"/> is <c>null</c>.
    /// </exception>
    protected internal LUDecomposition(Matrix<T> matrix, bool overwriteBaseMatrix)
      : base(matrix, overwriteBaseMatrix)
    {
    }

    /// <summary>
    /// Builds a decomposition that is already complete from factors computed elsewhere, so
    /// Decompose returns at once and never refactors the matrix.
    /// </summary>
    internal static LUDecomposition<T> FromFactors(
      Matrix<T> matrix, bool overwrite,
      Permutation rowPermutation, Matrix<T> lowerTriangularFactor,
      Matrix<T> upperTriangularFactor, Permutation columnPermutation)
    {
      var decomposition = new LUDecomposition<T> (matrix, overwrite);
      // A null permutation is replaced by the identity of matching size, so the solve and
      // determinant code never has to test for a missing permutation.
      decomposition.RowPermutation = rowPermutation != null
        ? rowPermutation
        : new Permutation(matrix.RowCount);
      decomposition.LowerTriangularFactor = lowerTriangularFactor;
      decomposition.UpperTriangularFactor = upperTriangularFactor;
      decomposition.ColumnPermutation = columnPermutation != null
        ? columnPermutation
        : new Permutation(matrix.ColumnCount);
      // Done must be set last, after every factor is assigned; the property getters call
      // Decompose, which would otherwise try to compute the factors again.
      decomposition.Done = true;

      return decomposition;
    }

    /// <summary>
    /// Computes the factors. An instance of this class itself comes from FromFactors with its
    /// factors set, so there is nothing left to compute; the algorithms override this.
    /// </summary>
    public override void Decompose()
    {
      if (Done) return;
      throw new InvalidOperationException();
    }



    /// <summary>
    /// Gets the upper unit triangular factor of the LU decomposition.
    /// </summary>
    /// <value>The upper unit triangular factor of the LU decomposition</value>
    /// <exception cref="System.ArgumentException">
    /// The matrix is not square.
    /// </exception>
    /// <exception cref="LinearAlgebra.MatrixSingularException">
    /// The base matrix is singular.
    /// </exception>
    public Matrix<T> UpperTriangularFactor
    {
      get
      {
        // The factor is computed on first access, so reading any factor property can throw the
        // singular or non-square exceptions.
        this.Decompose();
        return this.upperTriangularFactorField;
      }
      protected set
      {
        this.upperTriangularFactorField = value;
      }
    }

    /// <summary>
    /// Gets the lower unit triangular factor of the LU decomposition.
    /// </summary>
    /// <value>The lower unit triangular factor of the LU decomposition</value>
    /// <exception cref="System.ArgumentException">
    /// The matrix is not square.
    /// </exception>
    /// <exception cref="LinearAlgebra.MatrixSingularException">
    /// The base matrix is singular.
    /// </exception>
    public Matrix<T> LowerTriangularFactor
    {
      get
      {
        this.Decompose();
        return this.lowerTriangularFactorField;
      }
      protected set
      {
        this.lowerTriangularFactorField = value;
      }
    }

    /// <summary>
    /// Gets the row permutation of the LU decomposition.
    /// </summary>
    /// <value>The row permutation of the LU decomposition.</value>
    /// <exception cref="System.ArgumentException">
    /// The matrix is not square.
    /// </exception>
    /// <exception cref="LinearAlgebra.MatrixSingularException">
    /// The base matrix is singular.
    /// </exception>
    public Permutation RowPermutation
    {
      get
      {
        this.Decompose();
        return this.rowPermutationField;
      }
      protected set
      {
        this.rowPermutationField = value;
      }
    }

    /// <summary>
    /// Gets the column permutation of the LU decomposition.
    /// </summary>
    /// <value>The column permutation of the LU decomposition.</value>
    /// <exception cref="System.ArgumentException">
    /// The matrix is not square.
    /// </exception>
    /// <exception cref="LinearAlgebra.MatrixSingularException">
    /// The base matrix is singular.
    /// </exception>
    public Permutation ColumnPermutation
    {
      get
      {
        this.Decompose();
        return this.columnPermutationField;
      }
      protected set
      {
        this.columnPermutationField = value;
      }
    }



    /// <summary>
    /// Computes the action of the (row) permutation matrix on a column vector.
    /// </summary>
    /// <param name="vector">The vector on which to act.</param>
    /// <returns>The admissible result vector.</returns>
    /// <exception cref="System.ArgumentNullException">
    /// <paramref name="vector"/> is <c>null</c>.
    /// </exception>
    /// <exception cref="System.ArgumentException">
    /// <para>
    /// The length of <paramref name="vector"/> is smaller than the number of rows
    /// of this matrix.
    /// </para>
    /// </exception>
    /// <remarks>
    /// Equivalent to the expression <c>matrix.PermuteRows(matrixLU.RowPermutation)</c>
    /// but does not require constructing a new matrix for the row-permuted matrix.
    /// </remarks>
    /// <token>saferead</token>
    [Obsolete("Use RowPermutation.Apply instead.")]
    public Vector<T> ApplyP(Vector<T> vector)
    {
      if (vector == null)
        throw new ArgumentNullException("vector");
      // Only a vector shorter than the row count is rejected; a longer vector passes this check.
      if (BaseMatrix.RowCount > vector.Length)
        throw new DimensionMismatchException(DimensionType.Length, "vector",
          DimensionType.Column);

      return ApplyP(vector, false);
    }

    /// <summary>
    /// Computes the action of the (row) permutation matrix on a column vector.
    /// </summary>
    /// <param name="vector">The vector on which to act.</param>
    /// <param name="overwrite"><c>true</c> to overwrite <paramref name="vector" />;
    ///   <c>false</c> to compute the result in a separate vector.</param>
    /// <returns>The admissible result vector.</returns>
    /// <exception cref="System.ArgumentNullException">
    /// <paramref name="vector"/> is <c>null</c>.
    /// </exception>
    /// <exception cref="System.ArgumentException">
    /// <para>
    /// The length of <paramref name="vector"/> is smaller than the number of rows
    /// of this matrix.
    /// </para>
    /// </exception>
    /// <remarks>
    /// Equivalent to the expression <c>matrix.PermuteRows(matrixLU.RowPermutation)</c>,
    /// but does not require constructing a new matrix for the row-permuted matrix.
    /// </remarks>
    /// <token>safethread</token>
    [Obsolete("Use RowPermutation.Apply instead.")]
    public Vector<T> ApplyP(Vector<T> vector, bool overwrite)
    {
      if (vector == null)
        throw new ArgumentNullException("vector");
      if (BaseMatrix.RowCount > vector.Length)
        throw new DimensionMismatchException(DimensionType.Length, "vector",
          DimensionType.Column);

      // The row permutation is built by Decompose, so it must run before the permutation is
      // applied.
      Decompose();
      // Without overwrite, the permutation acts on a dense copy and the caller's vector keeps its
      // original order.
      if (!overwrite)
        vector = vector.ToDenseVector();

      RowPermutation.Apply((IPermutable)vector);
      return vector;
    }

    /// <summary>
    /// Computes the action of the (row) permutation matrix on another matrix.
    /// </summary>
    /// <param name="matrix">The matrix on which to act.</param>
    /// <returns>The admissible result matrix.</returns>
    /// <exception cref="System.ArgumentNullException">
    /// <paramref name="matrix"/> is <c>null</c>.
    /// </exception>
    /// <exception cref="System.ArgumentException">
    /// <para>
    /// The number of rows of <paramref name="matrix"/> is smaller than the number of
    /// rows of this matrix.
    /// </para>
    /// </exception>
    /// <remarks>
    /// Equivalent to the expression <c>matrix.PermuteRows(matrixLU.RowPermutation)</c>
    /// but does not require constructing a new matrix for the row-permuted matrix.
    /// </remarks>
    /// <token>saferead</token>
    [Obsolete("Use RowPermutation.Apply instead.")]
    public DenseMatrix<T> ApplyP(Matrix<T> matrix)
    {
      if (matrix == null)
        throw new ArgumentNullException("matrix");
      if (BaseMatrix.RowCount > matrix.RowCount)
        throw new DimensionMismatchException(DimensionType.Row, "matrix",
          DimensionType.Column);

      Decompose();
      // The dense copy is made here, so the overload is called with overwrite set to true and the
      // caller's matrix is left alone.
      return ApplyP(matrix.ToDenseMatrix(), true);
    }

    /// <summary>
    /// Computes the action of the (row) permutation matrix on another matrix.
    /// </summary>
    /// <param name="matrix">The matrix on which to act.</param>
    /// <param name="overwrite"><c>true</c> to overwrite
    ///   <paramref name="matrix" />; <c>false</c> to put the result
    ///   into a new matrix.</param>
    /// <returns>The admissible result matrix.</returns>
    /// <exception cref="System.ArgumentNullException">
    /// <paramref name="matrix"/> is <c>null</c>.
    /// </exception>
    /// <exception cref="System.ArgumentException">
    /// <para>
    /// The number of rows of <paramref name="matrix"/> is smaller than the number of
    /// rows of this matrix.
    /// </para>
    /// </exception>
    /// <remarks>
    /// Equivalent to the expression <c>matrix.PermuteRows(matrixLU.RowPermutation)</c>,
    /// but does not require constructing a new matrix for the row-permuted matrix.
    /// </remarks>
    /// <token>safethread</token>
    [Obsolete("Use RowPermutation.Apply instead.")]
    public DenseMatrix<T> ApplyP(DenseMatrix<T> matrix, bool overwrite)
    {
      if (matrix == null)
        throw new ArgumentNullException("matrix");
      if (BaseMatrix.RowCount > matrix.RowCount)
        throw new DimensionMismatchException(DimensionType.Row, "matrix",
          DimensionType.Column);

      if (!overwrite)
        matrix = matrix.ToDenseMatrix();

      Matrix<T> result = matrix.PermuteRows(RowPermutation);
      return matrix;
    }

    /// <summary>
    /// Solves a linear system of equations represented by the current LU decomposition.
    /// </summary>
    /// <param name="operation">If <see cref="TransposeOperation.None" />, solves the
    ///   untransposed system of equations; if <see cref="TransposeOperation.Transpose" />,
    ///   solves the transposed system of equations; if
    ///   <see cref="TransposeOperation.Conjugate" />, solves the conjugate system of
    ///   equations.</param>
    /// <param name="rightHandSide">A vector of constant terms.</param>
    /// <param name="result">A vector in which to store the result, or <c>null</c> to store
    ///   the result in a new vector.</param>
    /// <returns>The solution vector.</returns>
    /// <exception cref="System.ArgumentNullException">
    /// <paramref name="rightHandSide" /> is <c>null</c>.
    /// </exception>
    /// <exception cref="System.ArgumentException">
    /// The dimensions of this LU-factorization do not correspond to those of
    /// <paramref name="rightHandSide" />.
    /// </exception>
    /// <exception cref="LinearAlgebra.MatrixSingularException">
    /// The base matrix is singular.
    /// </exception>
    /// <token>safethread</token>
    /// <remarks>
    /// <para>The number of rows of <paramref name="rightHandSide" /> must equal the number
    ///   of rows of this matrix.</para>
    /// <para>If <paramref name="result" /> is <c>null</c>, a new vector is allocated
    ///   for the result. Otherwise, the solution vector is stored in
    ///   <paramref name="result" />.</para>
    /// <para>If <paramref name="rightHandSide" /> and <paramref name="result" /> refer to the
    ///   same vector, that vector is used to store the solution (and the original contents
    ///   of the vector are lost).</para>
    /// </remarks>
    public override Vector<T> SolveInto(TransposeOperation operation,
      Vector<T> rightHandSide, Vector<T> result)
    {
      
      // Validity is checked before anything else, so an invalid decomposition fails before the
      // right-hand side is examined.
      Decompose();
      
      LinearOperator<T>.CheckNotNull(rightHandSide, "rightHandSide");
      if (BaseMatrix.RowCount != rightHandSide.Length)
        throw new DimensionMismatchException(DimensionType.Length, "rightHandSide",
          DimensionType.Row);

      Decompose();
      // A singular factorization is detected here, before the triangular solves would divide by a
      // zero pivot.
      if (IsSingular())
        throw new MatrixSingularException();

      // The right-hand side is copied into result first, so every later step works in place on
      // result; when both refer to the same vector, its contents are replaced by the solution.
      result = rightHandSide.CopyToOrClone(result,
        CloningMethod.AllElementsWritable);

      // The order follows A = P^-1 L U Q^-1. Without transposition: apply P, solve with L, then U,
      // then undo Q. With transposition the order reverses: apply Q, solve with U, then L, then
      // undo P.
      if ((operation & TransposeOperation.Transpose) == 0)
      {
        // Only the conjugate bit is kept, so the triangular solves may conjugate but never
        // transpose.
        var transposeOperation = operation & TransposeOperation.Conjugate;

        result.Permute(RowPermutation);
        LowerTriangularFactor.SolveInto(transposeOperation, result, result);
        UpperTriangularFactor.SolveInto(transposeOperation, result, result);
        // The true argument applies the inverse of the column permutation, so the unknowns are
        // returned in the original column order.
        result.Permute(ColumnPermutation, true);
      }
      else
      {
        result.Permute(ColumnPermutation);
        UpperTriangularFactor.SolveInto(operation, result, result);
        LowerTriangularFactor.SolveInto(operation, result, result);
        result.Permute(RowPermutation, true);
      }

      return result;
    }

    /// <summary>
    /// Solves a linear system of equations represented by the current LU decomposition.
    /// </summary>
    /// <param name="operation">If <see cref="TransposeOperation.None" />, solves the
    ///   untransposed system of equations; if <see cref="TransposeOperation.Transpose" />,
    ///   solves the transposed system of equations; if
    ///   <see cref="TransposeOperation.Conjugate" />, solves the conjugate system of
    ///   equations.</param>
    /// <param name="rightHandSide">A matrix of constant terms.</param>
    /// <param name="result">A matrix in which to store the result, or <c>null</c> to store
    ///   the result in a new matrix.</param>
    /// <returns>The solution matrix.</returns>
    /// <exception cref="System.ArgumentNullException">
    /// <paramref name="rightHandSide" /> is <c>null</c>.
    /// </exception>
    /// <exception cref="System.ArgumentException">
    /// The dimensions of this LU-factorization do not correspond to those of
    /// <paramref name="rightHandSide" />.
    /// </exception>
    /// <exception cref="LinearAlgebra.MatrixSingularException">
    /// The base matrix is singular.
    /// </exception>
    /// <token>safethread</token>
    /// <remarks>
    /// <para>The number of rows of <paramref name="rightHandSide" /> must equal the number
    ///   of rows of this matrix.</para>
    /// <para>If <paramref name="result" /> is <c>null</c>, a new matrix is allocated
    ///   for the result. Otherwise, the solution is stored in
    ///   <paramref name="result" />.</para>
    /// <para>If <paramref name="rightHandSide" /> and <paramref name="result" /> refer to the
    ///   same matrix, that matrix is used to store the solution (and the original contents
    ///   of the matrix are lost).</para>
    /// </remarks>
    public override Matrix<T> SolveInto(TransposeOperation operation,
      Matrix<T> rightHandSide, Matrix<T> result)
    {
      
      Decompose();
      
      LinearOperator<T>.CheckNotNull(rightHandSide, "rightHandSide");
      if (BaseMatrix.RowCount != rightHandSide.RowCount)
        throw new DimensionMismatchException(DimensionType.Row, "rightHandSide", DimensionType.Row);

      Decompose();
      if (IsSingular())
        throw new MatrixSingularException();

      result = rightHandSide.CopyToOrClone(result, CloningMethod.AllElementsWritable);

      if ((operation & TransposeOperation.Transpose) == 0)
      {
        var transposeOperation = operation & TransposeOperation.Conjugate;

        // PermuteRows is called on result and its return value is not read afterwards, so the
        // later steps depend on it changing result in place.
        Matrix<T> x = result.PermuteRows(RowPermutation);
        LowerTriangularFactor.SolveInto(transposeOperation, result, result);
        Matrix<T> xxx = UpperTriangularFactor.SolveInto(transposeOperation, result, result);
        // The inverse of the column permutation puts the solution rows back in the original
        // variable order, matching the vector overload.
        Matrix<T> zzz = result.PermuteRows(ColumnPermutation.GetInverse());
      }
      else
      {
        Matrix<T> zzz = result.PermuteRows(ColumnPermutation);
        Matrix<T> xxx = UpperTriangularFactor.SolveInto(operation, result, result);
        Matrix<T> x = LowerTriangularFactor.SolveInto(operation, result, result);
        Matrix<T> y = result.PermuteRows(RowPermutation.GetInverse());
      }

      return result;
    }



    #region Public methods

    /// <summary>
    /// Computes the approximate rank of the matrix, i.e., the number of linearly
    /// independent rows or columns.
    /// </summary>
    /// <param name="tolerance">The tolerance to use for the computation.</param>
    /// <returns>The approximate rank of the matrix.</returns>
    /// <token>safethread</token>
    /// <remarks>
    /// <para>
    /// If the value of <paramref name="tolerance" /> is 0, the model precision level
    /// multiplied with the larger of the 1-norm or the infinity-norm of the matrix
    /// is used as tolerance level.
    /// </para>
    /// </remarks>
    public override int Rank(T tolerance)
    {
      
      Decompose();
      // A tolerance of 0 is replaced by a default scaled by the one-norm of the base matrix.
      SetZeroTolerance(ref tolerance, BaseMatrix, BaseMatrix.OneNorm());

      // Rank counts the diagonal entries of U whose magnitude is at least the tolerance. For
      // example, diagonal (5, 0.001, 2) with tolerance 0.01 gives rank 2.
      Vector<T> d = UpperTriangularFactor.GetDiagonal(0);
      int rank = 0;
      for (int i = 0; i < d.Length; i++)
      {
        if (Operations<T>.GreaterThanOrEqual(Operations<T>.Abs(d[i]), tolerance))
          rank++;
      }

      return rank;
    }

    /// <summary>
    /// Computes the inverse of the matrix.
    /// </summary>
    /// <param name="overwrite">
    /// <para>
    /// <c>true</c> to allow the method to overwrite the LU decomposition
    /// with its inverse.
    /// </para>
    /// <para>
    /// <c>false</c> to prevent overwriting. If the inverse cannot be represented
    /// by the same instance, the method will create a new instance of the
    /// appropriate type.
    /// </para>
    /// </param>
    /// <returns>The inverse of the matrix.</returns>
    /// <exception cref="System.ArgumentException">
    /// The base matrix is not square.
    /// </exception>
    /// <exception cref="LinearAlgebra.MatrixSingularException">
    /// The base matrix is singular.
    /// </exception>
    /// <token>safethread</token>
    /// <remarks>
    /// <para>
    /// The actual type of the returned matrix is not guaranteed to be the type
    /// of the <see cref="Decomposition{T}.BaseMatrix" />, but may also be a matrix of a type
    /// that can store the inverse.
    /// </para>
    /// </remarks>
    public override Matrix<T> GetInverse(bool overwrite)
    {
      

      Decompose();
      return Solve(DenseMatrix<T>.GetIdentity(BaseMatrix.RowCount));
    }

    /// <summary>
    /// Computes the determinant of the matrix.
    /// </summary>
    /// <returns>The determinant of the matrix.</returns>
    /// <exception cref="System.ArgumentException">
    /// The base matrix is not square.
    /// </exception>
    /// <exception cref="LinearAlgebra.MatrixSingularException">
    /// The base matrix is singular.
    /// </exception>
    /// <token>safethread</token>
    public override T GetDeterminant()
    {
      if (BaseMatrix.RowCount != BaseMatrix.ColumnCount)
        throw new DimensionMismatchException(StringResources.GetString("matrixNotSquare"));

      Decompose();

      // det(A) equals det(U) times the sign of each permutation, because L has a unit diagonal.
      // Each odd permutation flips the sign, so two odd permutations cancel.
      T determinant = UpperTriangularFactor.GetDeterminant();
      if (!RowPermutation.IsEven)
        determinant = Operations<T>.Negate(determinant);
      if (!ColumnPermutation.IsEven)
        determinant = Operations<T>.Negate(determinant);

      return determinant;
    }

    /// <summary>
    /// Estimates the condition number of the matrix.
    /// </summary>
    /// <returns>An estimate of the condition number of the matrix.</returns>
    /// <exception cref="System.ArgumentException">
    /// The base matrix is not square.
    /// </exception>
    /// <exception cref="LinearAlgebra.MatrixSingularException">
    /// The base matrix is singular.
    /// </exception>
    /// <token>safethread</token>
    /// <remarks>
    /// The estimate is the one-norm of the base matrix multiplied by the
    /// one-norm of its inverse.
    /// </remarks>
    public override T EstimateConditionNumber()
    {
      // A one-norm of zero is reported as an infinite condition number.
      T inverseNorm = GetInverse(false).OneNorm();
      if (Operations<T>.IsZero(inverseNorm))
        return Operations<T>.PositiveInfinity;
      else
        return Operations<T>.Multiply(BaseMatrix.OneNorm(), inverseNorm);
    }
    #endregion

    #region LinearOperator<T> implementation
    /// <summary>
    /// Gets the lower and upper triangular factors of the decomposition.
    /// </summary>
    /// <exception cref="LinearAlgebra.MatrixSingularException">
    /// The base matrix is singular.
    /// </exception>
    public override ReadOnlyCollection<Matrix<T>> Factors
    {
      get
      {
        Decompose();
        // The list is built once and cached; the factors are fixed after Decompose, so it does not
        // need rebuilding.
        if (factorsField == null)
        {
          var factors = new[] { LowerTriangularFactor, UpperTriangularFactor };
          factorsField = new ReadOnlyCollection<Matrix<T>>(factors);
        }
        return factorsField;
      }
    }
    #endregion
  }
}
