/*
 * Factors a complex Hermitian matrix into a pivoted indefinite form and reuses that factorization
 * for solving, determinants, inversion, condition estimation and rank. Decompose builds a
 * Hermitian copy (sharing the caller's element storage only when Overwrite is set), factors it in
 * place with the core routine, and records the pivots and the one-norm. It marks the matrix
 * singular when the smallest diagonal magnitude is within machine epsilon of zero. Every other
 * public method calls Decompose first, and the Done flag makes later calls return at once, so the
 * factored storage and pivots are shared state for all of them.
 */
using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;
using Extreme.Mathematics.Generic.LinearAlgebra;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme
{
  // Class ComplexHermitianIndefiniteDecomposition
  internal class ComplexHermitianIndefiniteDecomposition<A> : IndefiniteDecomposition<Complex<A>> where A : struct, IEquatable<A>, IComparable<A>
  {
    // Local fields
    private HermitianMatrix<Complex<A>> hermDec;
    /// <summary>
    /// Pivot information filled by the core decomposition; GetDeterminant treats a positive entry
    /// as a 1x1 block and any other entry as the first row of a 2x2 block.
    /// </summary>
    private int[] pivots;
    /// <summary>
    /// One-norm of the Hermitian matrix, taken before factoring, because the condition estimator
    /// needs the norm of the original matrix rather than of its factors.
    /// </summary>
    private A normCalculated;

    // Constructors
    public ComplexHermitianIndefiniteDecomposition(Matrix<Complex<A>> matrix, bool overwrite)
      : base(matrix, overwrite)
    {
    }

    public override void Decompose()
    {
      // Factoring again would run the core routine on data that already holds factors.
      if(Done)
        return;

      A matrixNorm = BaseMatrix.OneNorm().Re;
      this.hermDec = BaseMatrix as HermitianMatrix<Complex<A>>;
      // A general matrix is reduced to its lower triangle, so its upper-triangle entries play no
      // part.
      if(this.hermDec == null) // Must extract lower or upper triangle
        this.hermDec = HermitianMatrix<Complex<A>>.Extract(
          BaseMatrix.AsDenseMatrix(), MatrixTriangle.Lower, true);

      // The shallow copy keeps the factorization from altering the caller's matrix object;
      // CloneData also separates the element storage unless Overwrite permits factoring in place.
      this.hermDec = (HermitianMatrix<Complex<A>>)this.hermDec.ShallowCopy();
      if(!Overwrite)
        this.hermDec.CloneData();

      this.pivots = new int[this.hermDec.RowCount];
      Array1D<Complex<A>> vector = new Array1D<Complex<A>>(this.hermDec.RowCount);
      // Computed before HermitianDecompose, which overwrites this storage with the factors.
      normCalculated = CoreImplementations<Complex<A>>.LinearAlgebra.HermitianMatrixNorm(
        MatrixNorm.OneNorm, this.hermDec.TriangleMode, this.hermDec.RowCount,
        this.hermDec.Storage).Re;

      int pivotCount;
      CoreImplementations<A>.Decompositions.HermitianDecompose(
        this.hermDec.triangleMode, this.hermDec.RowCount, this.hermDec.Storage,
        this.pivots, out pivotCount);

      A epsilon = Operations<A>.Epsilon;
      A minDiag = this.hermDec.GetDiagonal(0).AbsoluteMin().Re;
      // Both solve overloads and GetInverse throw once the matrix is marked singular.
      if(Operations<A>.LessThanOrEqual(minDiag, epsilon)) // Singular matrix
        SetSingular();

      if(this.hermDec.triangleMode == MatrixTriangle.Lower)
      {
        TriangularMatrix<Complex<A>> lower = this.hermDec.ExtractLowerTriangle();
        this.LowerTriangularFactor = lower;
        this.UpperTriangularFactor = lower.ConjugateTranspose();
      }
      else
      {
        TriangularMatrix<Complex<A>> upper = this.hermDec.ExtractUpperTriangle();
        this.UpperTriangularFactor = upper;
        this.LowerTriangularFactor = upper.ConjugateTranspose();
      }

      // Mark this decomposition as done
      Done = true;
    }

    public override Vector<Complex<A>> SolveInto(
      TransposeOperation operation,
      Vector<Complex<A>> rightHandSide, Vector<Complex<A>> result)
    {
      LinearOperator<Complex<A>>.CheckNotNull(rightHandSide, "rightHandSide");

      if (BaseMatrix.ColumnCount != rightHandSide.Length)
        throw new DimensionMismatchException(
          DimensionType.Length, "rightHandSide", DimensionType.Column);

      // Decompose factors on first use and returns immediately on later calls.
      Decompose();

      if (IsSingular())
        throw new MatrixSingularException();

      if(result == null)
        result = Vector<Complex<A>>.Create(rightHandSide.Length);

      else if(result.Length != rightHandSide.Length)
        ThrowHelper.ThrowDimensionMismatch("rightHandSide", "result");

      // Arrays that should be modified
      DenseVector<Complex<A>> denseResult = result.AsDenseVector();
      // The right-hand side is copied into the result so that the core solve can replace it in
      // place with the solution.
      Vector<Complex<A>> temp = rightHandSide.CopyTo(denseResult);
      Array1D<Complex<A>> vector = denseResult.GetRawStorage();

      int info;
      CoreImplementations<A>.Decompositions.HermitianSolve(
        this.hermDec.triangleMode, this.hermDec.RowCount, 1,
        this.hermDec.Storage, this.pivots,
        vector.AsArray2DFrom(0, result.Length), out info);

      denseResult.SetRawStorage(vector);
      return denseResult.CopyTo(result);
    }

    public override Matrix<Complex<A>> SolveInto(
      TransposeOperation operation,
      Matrix<Complex<A>> rightHandSide, Matrix<Complex<A>> result)
    {
      LinearOperator<Complex<A>>.CheckNotNull(rightHandSide, "rightHandSide");

      if (BaseMatrix.ColumnCount != rightHandSide.RowCount)
        throw new DimensionMismatchException(
          DimensionType.Row, "rightHandSide", DimensionType.Column);

      Decompose();

      if (IsSingular())
        throw new MatrixSingularException();

      if (result == null)
        result = Matrix<Complex<A>>.Create(rightHandSide.RowCount, rightHandSide.ColumnCount);

      else
      {
        if(result.RowCount != rightHandSide.RowCount)
          throw ThrowHelper.RowCountMismatch("rightHandSide", "result");
        if(result.ColumnCount != rightHandSide.ColumnCount)
          throw ThrowHelper.ColumnCountMismatch("rightHandSide", "result");
      }

      // Arrays that should be modified
      DenseMatrix<Complex<A>> denseResult = result.AsDenseMatrix();
      Matrix<Complex<A>> temp = rightHandSide.CopyTo(denseResult);
      Array2D<Complex<A>> matrix = denseResult.GetRawStorage();

      // Do the calculation
      int info;
      CoreImplementations<A>.Decompositions.HermitianSolve(
        this.hermDec.triangleMode, this.hermDec.RowCount, result.ColumnCount,
        this.hermDec.Storage, this.pivots, matrix, out info);

      denseResult.SetRawStorage(matrix);
      return denseResult.CopyTo(result);
    }

    public override Complex<A> GetDeterminant()
    {
      Decompose();
      Complex<A> result = Operations<Complex<A>>.One;
      int order = this.hermDec.RowCount;

      for(int i = 0; i < order; i++)
      {
        if(this.pivots[i] > 0)
          result = Operations<Complex<A>>.Multiply(result, this.hermDec[i, i]);
        else // Must be 2x2 pivot block
        {
          // A 2x2 Hermitian block [[a, b], [conj(b), d]] has determinant a*d - |b|^2; for a = 2, d
          // = 3, b = 1 + i this is 6 - 2 = 4.
          result = Operations<Complex<A>>.Multiply(result, Operations<Complex<A>>.Subtract(
            Operations<Complex<A>>.Multiply(this.hermDec[i, i], this.hermDec[i + 1, i + 1]),
            this.hermDec[i, i + 1].MagnitudeSquared));
          // Skips the second row of the 2x2 block, which the line above has already consumed.
          i++;
        }
      }

      return result;
    }

    public override Matrix<Complex<A>> GetInverse(bool overwrite)
    {
      Decompose();

      if(IsSingular())
        throw new MatrixSingularException();

      HermitianMatrix<Complex<A>> invMatrix = this.hermDec;
      // Without overwrite, the inverse is written into a clone, so the factored storage stays
      // usable for later solves.
      if(!overwrite)
        invMatrix = (HermitianMatrix<Complex<A>>)this.hermDec.Clone();

      int info;
      CoreImplementations<A>.Decompositions.HermitianInvert(
        this.hermDec.triangleMode, this.hermDec.RowCount,
        invMatrix.Storage, this.pivots, out info);

      return invMatrix;
    }

    public override Complex<A> EstimateConditionNumber()
    {
      Decompose();

      int info;
      A result = Operations<A>.Zero;
      CoreImplementations<A>.Decompositions.HermitianEstimateCondition(
        this.hermDec.TriangleMode, this.hermDec.RowCount,
        this.hermDec.Storage, this.pivots, normCalculated, out result, out info);

      // The core routine yields a reciprocal condition estimate, so inverting it gives the
      // condition number; for example, 0.01 becomes 100.
      return Operations<Complex<A>>.Reciprocal(result);
    }

    public override int Rank(Complex<A> tolerance)
    {
      Decompose();

      A comparisonTolerance = tolerance.Re;
      // A negative tolerance requests the default eps * max(rows, cols) * one-norm; for a 4x4
      // matrix with one-norm 10 this is 40 eps.
      if(Operations<A>.Sign(comparisonTolerance) < 0) // Should calculate tolerance
        comparisonTolerance = Operations<A>.Multiply(Operations<A>.Multiply(Operations<A>.Epsilon,
          Operations<A>.FromInt32(Math.Max(BaseMatrix.RowCount, BaseMatrix.ColumnCount))),
          BaseMatrix.OneNorm().Re);

      Vector<Complex<A>> diagonal = LowerTriangularFactor.GetDiagonal(0);
      int result = 0;
      // Only diagonal magnitudes strictly greater than the tolerance count toward the rank.
      for(int i = 0; i < diagonal.Length; i++)
        if(Operations<Complex<A>>.Compare(Operations<Complex<A>>.Abs(diagonal[i]), comparisonTolerance) > 0)
          result++;

      return result;
    }
  }
}
