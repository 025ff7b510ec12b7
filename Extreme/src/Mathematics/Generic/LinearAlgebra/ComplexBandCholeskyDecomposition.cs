using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using Extreme.Collections;
using Extreme.Mathematics.Generic;
using Extreme.Mathematics.Generic.LinearAlgebra;
using Extreme.Mathematics;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme.Mathematics.Generic.LinearAlgebra
{
  /// <summary>
  /// Represents the Cholesky decomposition of a complex band matrix.
  /// </summary>
  /// <remarks>
  /// <token>safethread</token>
  /// </remarks>
  internal sealed class ComplexBandCholeskyDecomposition<T> : CholeskyDecomposition<Complex<T>>
  {
    #region Fields
    private T oneNorm;
    private ReadOnlyCollection<Matrix<Complex<T>>> factors;
    #endregion
    /// <summary>
    /// Initializes a new instance of the <see cref="ComplexBandCholeskyDecomposition{T}"/> class.
    /// </summary>
    /// <param name="matrix">The band matrix to decompose.</param>
    /// <param name="overwriteBaseMatrix">
    /// <c>true</c> if the decomposition of the matrix may overwrite the matrix;
    /// <c>false</c> if the decomposition should be performed on a copy.
    /// </param>
    /// <exception cref="System.ArgumentNullException">
    /// <paramref name="matrix" /> is <c>null</c>.
    /// </exception>
    public ComplexBandCholeskyDecomposition(
      BandMatrix<Complex<T>> matrix, bool overwriteBaseMatrix)
      : base(matrix, overwriteBaseMatrix)
    {
      if (matrix == null)
        throw new ArgumentNullException("matrix");
    }
    /// <summary>
    /// Performs the Cholesky decomposition on the matrix.
    /// </summary>
    /// <returns><c>true</c> if the decomposition succeeded; <c>false</c> if the
    /// matrix is not positive definite.</returns>
    /// <token>safethread</token>
    /// <exception cref="System.InvalidOperationException">
    /// The <see cref="Decomposition{T}.BaseMatrix" /> is not a band matrix.
    /// </exception>
    public override bool TryDecompose()
    {
      
      // Done makes the call idempotent, so later calls return true without factorizing again.
      if (Done)
        return true;

      BandMatrix<Complex<T>> m = this.BaseMatrix as BandMatrix<Complex<T>>;
      if (m == null)
        throw new InvalidOperationException("The base matrix of a band decomposition must "
          + "be a band matrix.");

      // The norm is taken before the data is overwritten, because the condition estimate needs the
      // norm of the original matrix.
      oneNorm = m.OneNorm().Re;
      // A shallow copy keeps the base matrix object untouched. Without Overwrite, the data is
      // cloned too, so the factorization never changes the caller's values.
      m = (BandMatrix<Complex<T>>)m.ShallowCopy();
      if (!Overwrite)
        m.CloneData();

      int info = 0;
      CoreImplementations<T>.Decompositions.BandCholeskyDecompose(m.Attributes.Triangle,
        m.RowCount, m.UpperBandwidth, m.Storage, out info);
      // A positive info value means the matrix is not positive definite, so the method returns
      // false without setting Done.
      if (info > 0)
        return false;

      // Only the stored triangle holds the factor, and the other triangle is its conjugate
      // transpose.
      if (m.IsUpperTriangular)
      {
        UpperTriangularFactor = m;
        LowerTriangularFactor = m.ConjugateTranspose();
      }
      else
      {
        UpperTriangularFactor = m.ConjugateTranspose();
        LowerTriangularFactor = m;
      }

      Done = true;
      return true;
    }
    #region LinearOperator<T> implementation
    /// <inheritdoc />
    /// <exception cref="LinearAlgebra.MatrixSingularException">
    /// The base matrix is singular.
    /// </exception>
    /// <exception cref="System.ArgumentNullException">
    /// <paramref name="rightHandSide" /> is <c>null</c>.
    /// </exception>
    /// <exception cref="System.ArgumentException">
    /// The dimensions of <paramref name="rightHandSide"/> do not match the dimensions
    ///   of the matrix.
    /// </exception>
    public override Vector<Complex<T>> SolveInto(TransposeOperation operation,
      Vector<Complex<T>> rightHandSide, Vector<Complex<T>> result)
    {
      

      LinearOperator<Complex<T>>.CheckNotNull(rightHandSide, "rightHandSide");
      if (BaseMatrix.ColumnCount != rightHandSide.Length)
        throw new DimensionMismatchException(DimensionType.Length,
          "rightHandSide", DimensionType.Column);

      Decompose();
      if (IsSingular())
        throw new MatrixSingularException();

      if (result == null)
        result = Vector<Complex<T>>.Create(rightHandSide.Length);
      else if (result.Length != rightHandSide.Length)
        ThrowHelper.ThrowDimensionMismatch("rightHandSide", "result");

      DenseVector<Complex<T>> denseResult = result.AsDenseVector();
      Vector<Complex<T>> copy = rightHandSide.CopyTo(denseResult);

      int info;

      BandMatrix<Complex<T>> u = UpperTriangularFactor as BandMatrix<Complex<T>>;
      var data = denseResult.GetRawStorage();
      // The operation argument is ignored, because a Hermitian matrix equals its conjugate
      // transpose. Only the factor in its stored triangle is passed.
      CoreImplementations<T>.Decompositions.BandCholeskySolve(u.Attributes.Triangle, u.RowCount,
        u.UpperBandwidth, 1, u.Storage, data.AsArray2DFrom(0, denseResult.Length), out info);
      denseResult.SetRawStorage(data);
      return denseResult.CopyTo(result);
    }

    public override Matrix<Complex<T>> SolveInto(TransposeOperation operation,
      Matrix<Complex<T>> rightHandSide, Matrix<Complex<T>> result)
    {
      LinearOperator<Complex<T>>.CheckNotNull(rightHandSide, "rightHandSide");
      if (BaseMatrix.ColumnCount != rightHandSide.RowCount)
        throw new DimensionMismatchException(DimensionType.Row, "rightHandSide",
          DimensionType.Column);

      Decompose();
      if (IsSingular())
        throw new MatrixSingularException();

      if (result == null)
        result = Matrix<Complex<T>>.Create(rightHandSide.RowCount, rightHandSide.ColumnCount);
      else
        rightHandSide.CheckSameDimensions("rightHandSide", result, "result");

      DenseMatrix<Complex<T>> denseResult = result.AsDenseMatrix();
      rightHandSide.CopyTo(denseResult);

      int info;

      BandMatrix<Complex<T>> u = UpperTriangularFactor as BandMatrix<Complex<T>>;
      var data = denseResult.GetRawStorage();
      CoreImplementations<T>.Decompositions.BandCholeskySolve(u.Attributes.Triangle, u.RowCount,
        u.UpperBandwidth, result.ColumnCount, u.Storage, data, out info);
      denseResult.SetRawStorage(data);
      return denseResult.CopyTo(result);
    }
    #endregion

    /// <summary>
    /// Computes the determinant of the band matrix.
    /// </summary>
    /// <exception cref="LinearAlgebra.MatrixSingularException">
    /// <para>
    /// The base matrix is singular.
    /// </para>
    /// </exception>
    /// <token>safethread</token>
    public override Complex<T> GetDeterminant()
    {
      // det(A) = |det(U)|², because A = U^H U, so the determinant is real and non-negative.
      return (Complex<T>)UpperTriangularFactor.GetDeterminant().MagnitudeSquared;
    }

    public override Matrix<Complex<T>> GetInverse(bool overwrite)
    {
      DenseMatrix<Complex<T>> identity = DenseMatrix<Complex<T>>.GetIdentity(BaseMatrix.RowCount);
      Matrix<Complex<T>> result = this.SolveInto(TransposeOperation.None, identity, identity);
      // The inverse of a Hermitian matrix is Hermitian, so only its upper triangle is kept.
      return HermitianMatrix<Complex<T>>.Extract(identity, identity.RowCount, 0, 0,
        MatrixTriangle.Upper);
    }

    /// <summary>
    /// Estimates the condition number of the matrix.
    /// </summary>
    /// <returns>An estimate of the condition number of the matrix.</returns>
    /// <token>safethread</token>
    public override Complex<T> EstimateConditionNumber()
    {
        
      Decompose();
      int info;
      T rCond;
      BandMatrix<Complex<T>> u = UpperTriangularFactor as BandMatrix<Complex<T>>;
      CoreImplementations<T>.Decompositions.BandCholeskyEstimateCondition(
        u.Attributes.Triangle,
        u.RowCount,
        u.UpperBandwidth,
        u.Storage,
        oneNorm,
        out rCond,
        out info);

      return (Complex<T>)Operations<T>.Reciprocal(rCond);
    }

    public override int Rank(Complex<T> tolerance)
    {
      Decompose();
      // Only the real part of the tolerance is used.
      T aTolerance = tolerance.Re;
      SetZeroTolerance(ref aTolerance, BaseMatrix, oneNorm);

      Vector<Complex<T>> d = UpperTriangularFactor.GetDiagonal(0);
      int rank = 0;
      for (int i = 0; i < d.Length; i++)
      {
        if (Operations<T>.GreaterThanOrEqual(d[i].Magnitude, aTolerance))
          rank++;
      }

      return rank;
    }

    public override ReadOnlyCollection<Matrix<Complex<T>>> Factors
    {
      get
      {
        Decompose();
        if (factors == null)
        {
          // The lower factor is the conjugate transpose of the upper factor, as with the
          // LowerTriangularFactor set in TryDecompose.
          var factorArray = new[] { UpperTriangularFactor.ConjugateTranspose(), UpperTriangularFactor };
          this.factors = new ReadOnlyCollection<Matrix<Complex<T>>>(factorArray);
        }
        return factors;
      }
    }
  }
}
