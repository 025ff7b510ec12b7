using System;
using System.Collections.Generic;
using System.Linq;

using Extreme.Collections;
using Extreme.Mathematics.Generic;
using Extreme.Mathematics.Generic.LinearAlgebra;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme.Mathematics.Generic.LinearAlgebra
{
  /// <summary>
  /// Represents the LU factorization of a band matrix.
  /// </summary>
  /// <typeparam name="A">The elementary type of the elements of the band matrix.</typeparam>
  /// <remarks>
  /// <token>safethread</token>
  /// </remarks>
  internal class BandLUDecomposition<A> : LUDecomposition<A>
  {
    #region Fields

    /// <summary>
    /// The storage holds L and U together in LAPACK-style band layout, so the two factor matrices
    /// below are views into the same array.
    /// </summary>
    private int lowerBandwidth;
    private int upperBandwidth;
    private Array2D<A> storage;
    private PivotVector pivots;
    private A baseMatrixOneNorm;
    private A epsilon;
    #endregion

    /// <summary>
    /// Initializes a new instance of the <see cref="BandLUDecomposition{A}"/> class.
    /// </summary>
    /// <param name="bandMatrix">The band matrix to decompose.</param>
    /// <param name="overwriteBaseMatrix">
    /// <c>true</c> if the decomposition of the matrix may overwrite the matrix;
    /// <c>false</c> if the decomposition should be performed on a copy.
    /// </param>
    /// <exception cref="System.ArgumentNullException">
    /// <paramref name="bandMatrix" /> is <c>null</c>.
    /// </exception>
    public BandLUDecomposition(
      BandMatrix<A> bandMatrix, bool overwriteBaseMatrix)
      : base(bandMatrix, overwriteBaseMatrix)
    {
      epsilon = Operations<A>.Epsilon;
      if (bandMatrix == null)
        throw new ArgumentNullException("bandMatrix{T}");

      // The tolerance is epsilon times min(rows, columns). For example, a 100 by 80 matrix gives
      // 80 times epsilon.
      epsilon = Operations<A>.Multiply(Operations<A>.Epsilon,
        Operations<A>.FromInt32(Math.Min(bandMatrix.RowCount, bandMatrix.ColumnCount)));
    }

    #region Public Methods

    /// <summary>
    /// Computes the LU decomposition of the current matrix, using band storage.
    /// </summary>
    /// <remarks>
    /// This method uses partial pivoting. The row permutation is returned
    /// by the <see cref="LUDecomposition{T}.RowPermutation" /> property, the lower unit
    /// triangular factor is returned by the
    /// <see cref="LUDecomposition{T}.LowerTriangularFactor" /> property, and the upper
    /// triangular factor is returned by the
    /// <see cref="LUDecomposition{T}.UpperTriangularFactor" /> property.
    /// If the matrix is singular, the decomposition is marked as singular.
    /// </remarks>
    /// <token>safethread</token>
    public override void Decompose()
    {
      if (Done)
        return;

      // This cast assumes the base matrix is a band matrix; the constructor accepts only a
      // BandMatrix.
      var bandMatrix = BaseMatrix as BandMatrix<A>;
      this.lowerBandwidth = bandMatrix.LowerBandwidth;
      this.upperBandwidth = bandMatrix.UpperBandwidth;
      // Storage is filled only once. When Overwrite is set, the factorization works directly in
      // the base matrix's own band storage.
      if (storage.IsEmpty)
      {
        if (Overwrite)
          this.storage = ((BandMatrix<A>)this.BaseMatrix).Storage.From(-lowerBandwidth, 0);
        else
          this.storage = bandMatrix.ToGeneralBandMatrix(true).Storage.From(-lowerBandwidth, 0);
      }
      // The one-norm is taken now, before factorization overwrites the storage, because the
      // condition estimate and the rank tolerance need the norm of the original matrix.
      this.baseMatrixOneNorm = bandMatrix.OneNorm();
      this.pivots = new PivotVector(bandMatrix.RowCount,
        new int[Math.Min(bandMatrix.RowCount, bandMatrix.ColumnCount)]);

      int singularityIndex = 0;
      CoreImplementations<A>.Decompositions.BandLUDecompose(
        bandMatrix.RowCount,
        bandMatrix.ColumnCount,
        lowerBandwidth,
        upperBandwidth,
        storage,
        this.pivots.Storage,
        out singularityIndex
        );
      // A positive index marks a zero pivot; the factors are still stored, and the solve methods
      // later throw because IsSingular is set.
      if (singularityIndex > 0)
        SetSingular();

      this.RowPermutation = pivots.ToPermutation();
      // Band LU uses row pivoting only, so the column permutation is the identity.
      this.ColumnPermutation = new Permutation(bandMatrix.ColumnCount);

      // Pivoting widens U's upper bandwidth to kl + ku.
      this.UpperTriangularFactor = new BandMatrix<A>(
        MatrixTriangle.Upper,
        Math.Min(bandMatrix.RowCount, bandMatrix.ColumnCount),
        bandMatrix.ColumnCount,
        lowerBandwidth + upperBandwidth,
        MatrixDiagonal.NonUnitDiagonal,
        storage);
      // The multipliers of L are stored below U's kl + ku + 1 rows, and L's diagonal is implied to
      // be 1.
      this.LowerTriangularFactor =
        new BandMatrix<A>(
        MatrixTriangle.Lower,
        bandMatrix.RowCount,
        Math.Min(bandMatrix.RowCount, bandMatrix.ColumnCount),
        lowerBandwidth,
        MatrixDiagonal.UnitDiagonal,
        storage.From(lowerBandwidth + upperBandwidth, 0));

      Done = true;
    }

    /// <summary>
    /// Solves the system of linear equations represented by the matrix.
    /// </summary>
    /// <param name="operation">If <see cref="TransposeOperation.None" />, solves the
    ///   untransposed system of equations; if <see cref="TransposeOperation.Transpose" />,
    ///   solves the transposed system of equations, and if
    ///   <see cref="TransposeOperation.Conjugate" />, solves the conjugate system of
    ///   equations.</param>
    /// <param name="rightHandSide">The right-hand side of the system of equations.</param>
    /// <param name="result">A vector in which to store the result, or <c>null</c> to
    ///   store the result in a new vector.</param>
    /// <returns>The vector representing the solution.</returns>
    /// <exception cref="System.ArgumentNullException">
    /// <paramref name="rightHandSide" /> is <c>null</c>.
    /// </exception>
    /// <exception cref="System.ArgumentException">
    /// The dimensions of <paramref name="rightHandSide" /> are not compatible with the
    ///   matrix.
    /// </exception>
    /// <exception cref="LinearAlgebra.MatrixSingularException">
    /// The current matrix is singular.
    /// </exception>
    /// <token>safethread</token>
    /// <remarks>
    /// <para>
    /// If <paramref name="result" /> is <c>null</c>, a new vector will be created to
    /// hold the result.
    /// </para>
    /// <para>If <paramref name="rightHandSide" /> and <paramref name="result" /> refer to the
    ///   same object, the result will be returned in the provided object and the original
    ///   contents will be lost.</para>
    /// </remarks>
    public override Vector<A> SolveInto(TransposeOperation operation,
      Vector<A> rightHandSide, Vector<A> result)
    {
      
      Decompose();
      
      LinearOperator<A>.CheckNotNull(rightHandSide, "rightHandSide");
      if (BaseMatrix.RowCount != rightHandSide.Length)
        throw new DimensionMismatchException(DimensionType.Length,
          "rightHandSide", DimensionType.Row);

      Decompose();
      if (IsSingular())
        throw new MatrixSingularException();

      // The solve runs in a dense buffer, and the result is copied back into result only at the
      // end.
      if (result == null)
        result = Vector<A>.Create(rightHandSide.Length);
      else if (result.Length != rightHandSide.Length)
        ThrowHelper.ThrowDimensionMismatch("rightHandSide", "result");

      DenseVector<A> denseResult = result.AsDenseVector();
      Vector<A> copy = rightHandSide.CopyTo(denseResult);

      int info = 0;

      var data = denseResult.GetRawStorage();
      {
        CoreImplementations<A>.Decompositions.BandLUSolve(
          operation,
          this.RowCount,
          lowerBandwidth,
          upperBandwidth,
          1,
          storage,
          this.pivots.Storage,
          data.AsArray2DFrom(0, result.Length),
          out info);
      }
      denseResult.SetRawStorage(data);
      return denseResult.CopyTo(result);
    }

    /// <summary>
    /// Solves the system of linear equations represented by the matrix.
    /// </summary>
    /// <param name="operation">If <see cref="TransposeOperation.None" />, solves the
    ///   untransposed system of equations; if <see cref="TransposeOperation.Transpose" />,
    ///   solves the transposed system of equations, and if
    ///   <see cref="TransposeOperation.Conjugate" />, solves the conjugate system of
    ///   equations.</param>
    /// <param name="rightHandSide">The right-hand side of the system of equations.</param>
    /// <param name="result">A matrix in which to store the result, or <c>null</c> to
    ///   store the result in a new matrix.</param>
    /// <returns>The matrix representing the solution.</returns>
    /// <exception cref="System.ArgumentNullException">
    /// <paramref name="rightHandSide"/> is <c>null</c>.
    /// </exception>
    /// <exception cref="System.ArgumentException">
    /// The dimensions of <paramref name="rightHandSide"/> are not compatible with the
    ///   matrix.
    /// </exception>
    /// <exception cref="LinearAlgebra.MatrixSingularException">
    /// The current matrix is singular.
    /// </exception>
    /// <token>safethread</token>
    /// <remarks>
    /// <para>
    /// If <paramref name="result"/> is <c>null</c>, a new matrix
    /// will be created to hold the result.
    /// </para>
    /// </remarks>
    public override Matrix<A> SolveInto(TransposeOperation operation,
      Matrix<A> rightHandSide, Matrix<A> result)
    {
      
      Decompose();
      
      LinearOperator<A>.CheckNotNull(rightHandSide, "rightHandSide");
      CheckSameRowCount(rightHandSide, "rightHandSide");
      Decompose();
      if (IsSingular())
        throw new MatrixSingularException();

      if (result == null)
        result = Matrix<A>.Create(rightHandSide.RowCount, rightHandSide.ColumnCount);
      else
        rightHandSide.CheckSameDimensions("rightHandSide", result, "result");

      DenseMatrix<A> denseResult = result.AsDenseMatrix();
      rightHandSide.CopyTo(denseResult);
      int info = 0;

      var data = denseResult.GetRawStorage();
      CoreImplementations<A>.Decompositions.BandLUSolve(
        operation,
        this.RowCount,
        lowerBandwidth,
        upperBandwidth,
        result.ColumnCount,
        storage,
        pivots.Storage,
        data,
        out info);
      denseResult.SetRawStorage(data);
      return denseResult.CopyTo(result);
    }

    /// <include file='Documentation.xml' path='Extreme.Mathematics/LinearAlgebra/MatrixDecomposition/*' />
    /// <token>safethread</token>
    /// <remarks>
    /// <para>
    /// If the value of <paramref name="tolerance" /> is 0, the model precision level
    /// multiplied with the larger of the 1-norm or the infinity-norm of the matrix
    /// is used as tolerance level.
    /// </para>
    /// </remarks>
    public override int Rank(A tolerance)
    {
      Decompose();
      SetZeroTolerance(ref tolerance, BaseMatrix, baseMatrixOneNorm);

      // Row kl + ku of the band storage holds U's main diagonal, which is the pivot row read for
      // the rank.
      ArraySlice<A> d = storage.Row(lowerBandwidth + upperBandwidth);
      int rank = 0;
      int minmn = Math.Min(this.RowCount, this.ColumnCount);

      for (int i = 0; i < minmn; i++)
      {
        if (Operations<A>.GreaterThanOrEqual(Operations<A>.Abs(d[i]), tolerance))
          rank++;
      }

      return rank;
    }

    /// <summary>
    /// Computes the inverse of the matrix.
    /// </summary>
    /// <param name="overwriteBaseMatrix">
    /// <para>
    /// <c>true</c> to allow the method to overwrite the LU decomposition
    ///   with its inverse.
    /// </para>
    /// <para>
    /// <c>false</c> to prevent overwriting. If the inverse cannot be represented
    ///   by the same instance, the method will create a new instance of the
    ///   appropriate type.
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
    public override Matrix<A> GetInverse(bool overwriteBaseMatrix)
    {
      if (BaseMatrix.RowCount != BaseMatrix.ColumnCount)
        throw new DimensionMismatchException(StringResources.GetString("matrixNotSquare"));

      Decompose();

      if (IsSingular())
        throw new MatrixSingularException();

      // The solve runs in place on the identity, so after it returns that matrix holds the
      // inverse.
      var identity = DenseMatrix<A>.GetIdentity(BaseMatrix.ColumnCount);
      int info;

      CoreImplementations<A>.Decompositions.BandLUSolve(
        TransposeOperation.None,
        BaseMatrix.RowCount,
        lowerBandwidth,
        upperBandwidth,
        identity.ColumnCount,
        storage,
        pivots.Storage,
        identity.Storage, out info);

      return identity;
    }

    /// <summary>
    /// Estimates the condition number of the matrix.
    /// </summary>
    /// <returns>An estimate of the condition number of the matrix.</returns>
    /// <token>safethread</token>
    public override A EstimateConditionNumber()
    {
      this.Decompose();
      int info;
      A rCond;

      CoreImplementations<A>.Decompositions.BandLUEstimateCondition(
        MatrixNorm.OneNorm,
        this.RowCount,
        lowerBandwidth,
        upperBandwidth,
        this.storage,
        this.pivots.Storage,
        baseMatrixOneNorm,
        out rCond,
        out info);

      // The routine returns the reciprocal condition number, so its reciprocal is the estimate. An
      // rCond of 0.01 gives 100.
      return Operations<A>.Reciprocal(rCond);
    }
    #endregion
  }
}
