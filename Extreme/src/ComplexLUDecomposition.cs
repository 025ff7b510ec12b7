/*
 * Computes a row-pivoted LU factorization of a general complex matrix and uses it for solving,
 * rank, inversion and condition estimation. DecomposeCore puts the matrix in dense form and
 * factors its raw storage in place. It also records the row pivots and the one-norm, marks the
 * matrix singular, and extracts the triangular factors. The raw factor array is kept in the matrix
 * field so that methods can pass it to the core routines and write it back into lu afterwards.
 * Done makes later DecomposeCore calls return false without factoring, and callers then reload the
 * array from lu.
 */
using System;
using System.Collections.Generic;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;
using Extreme.Mathematics.Generic.LinearAlgebra;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme
{
  // Class ComplexLUDecomposition
  internal class ComplexLUDecomposition<A> : LUDecomposition<Complex<A>> where A : struct, IEquatable<A>, IComparable<A>
  {
    // Local fields
    private DenseMatrix<Complex<A>> lu; // Decomposed matrix
    private PivotVector pivotVector;
    private A norm;
    private Array2D<Complex<A>> matrix;
    /// <summary>
    /// Singularity threshold on the smallest diagonal magnitude; the constructor scales it to eps *
    /// min(rows, cols), so a 3x5 matrix gets 3 eps.
    /// </summary>
    private A threshold = Operations<A>.Epsilon;

    // Constructors
    public ComplexLUDecomposition(Matrix<Complex<A>> matrix, bool overwrite)
      : base(matrix, overwrite)
    {
      if(object.ReferenceEquals(matrix, null))
        throw new ArgumentNullException("matrix");

      threshold = Operations<A>.Multiply(Operations<A>.Epsilon, Operations<A>.FromInt32(Math.Min(matrix.RowCount, matrix.ColumnCount)));
    }

    public override void Decompose()
    {
      // Decompose always writes the factored array back into lu; the returned flag is not used
      // here.
      bool returnedFromTry = DecomposeCore(true);
    }

    private bool DecomposeCore(bool storeResult)
    {
      // A false return tells callers that no factoring happened in this call, so the matrix field
      // may need to be reloaded from lu.
      if(Done)
        return false;

      if(null == lu)
      {
        // Only a dense matrix with overwrite permission is factored in place; any other matrix is
        // copied first.
        if((BaseMatrix is DenseMatrix<Complex<A>>) && Overwrite)
          lu = (DenseMatrix<Complex<A>>)BaseMatrix;
        else
          lu = BaseMatrix.ToDenseMatrix();
      }

      // Norm of the unfactored matrix, used by EstimateConditionNumber and the default rank
      // tolerance.
      norm = lu.OneNorm().Re;
      // Only min(rows, cols) pivot entries are produced by the elimination.
      pivotVector = new PivotVector(lu.RowCount, new int[Math.Min(lu.RowCount, lu.ColumnCount)]);
      int info = 0;
      matrix = lu.GetRawStorage();
      CoreImplementations<A>.Decompositions.LUDecompose(lu.RowCount, lu.ColumnCount, matrix,
        pivotVector.Pivots, out info);

      // With storeResult false, writing the array back into lu is left to the caller.
      if(storeResult)
        lu.SetRawStorage(matrix);

      // A positive info from the core routine marks singularity directly; otherwise the smallest
      // diagonal magnitude is compared with the threshold.
      if(info > 0) SetSingular();
      else
      {
        A val = lu.GetDiagonal(0).AbsoluteMin().Re;
        if(Operations<A>.LessThanOrEqual(val, threshold)) SetSingular();
      }

      RowPermutation = pivotVector.ToPermutation();

      // Only rows are exchanged during pivoting, so the column permutation is the identity.
      ColumnPermutation = new Permutation(BaseMatrix.ColumnCount);

      // For column-major storage, the lower factor is extracted with a unit diagonal and the
      // trapezoid shapes use min(rows, cols); for row-major storage, the upper factor takes the
      // unit diagonal instead.
      if(lu.ElementOrder == MatrixElementOrder.ColumnMajor)
      {
        UpperTriangularFactor = TriangularMatrix<Complex<A>>.ExtractUpperTriangle(lu,
          Math.Min(lu.RowCount, lu.ColumnCount), lu.ColumnCount, MatrixDiagonal.NonUnitDiagonal);
        LowerTriangularFactor = TriangularMatrix<Complex<A>>.ExtractLowerTriangle(lu,
          lu.RowCount, Math.Min(lu.RowCount, lu.ColumnCount), MatrixDiagonal.UnitDiagonal);
      }
      else
      {
        UpperTriangularFactor = TriangularMatrix<Complex<A>>.ExtractUpperTriangle(
          lu, MatrixDiagonal.UnitDiagonal);
        LowerTriangularFactor = TriangularMatrix<Complex<A>>.ExtractLowerTriangle(
          lu, MatrixDiagonal.NonUnitDiagonal);
      }

      Done = true;

      return true;
    }

    public override Vector<Complex<A>> SolveInto(TransposeOperation operation, Vector<Complex<A>> rightHandSide, Vector<Complex<A>> result)
    {
      Decompose();

      LinearOperator<Complex<A>>.CheckNotNull(rightHandSide, "rightHandSide");

      if(BaseMatrix.RowCount != rightHandSide.Length)
        throw new DimensionMismatchException(DimensionType.Length,
          "rightHandSide", DimensionType.Row);

      bool doWork = DecomposeCore(false);

      if(IsSingular())
      {
        // possibly store decomposition results
        if(doWork && lu.ElementOrder == MatrixElementOrder.RowMajor)
          lu.SetRawStorage(matrix);
        throw new MatrixSingularException();
      }

      if(result == null)
        result = Vector<Complex<A>>.Create(rightHandSide.Length);

      else if(result.Length != rightHandSide.Length)
        ThrowHelper.ThrowDimensionMismatch("rightHandSide", "result");

      // The right-hand side is copied into a writable result that LUSolve overwrites in place with
      // the solution.
      result = rightHandSide.CopyToOrClone(result, CloningMethod.AllElementsWritable);

      // Ready for solving
      DenseVector<Complex<A>> denseResult = result.AsDenseVector();
      int info = 0;
      // When this call did no factoring, the raw factor array is reloaded from lu before solving.
      if(!doWork)
        matrix = lu.GetRawStorage();

      Array1D<Complex<A>> temp = denseResult.GetRawStorage();
      CoreImplementations<A>.Decompositions.LUSolve(operation, RowCount, 1,
        matrix, pivotVector.Pivots, temp.AsArray2DFrom(0, result.Length), out info);
      // Writes the factor array back into lu after the solve.
      lu.SetRawStorage(matrix);

      denseResult.SetRawStorage(temp);
      return denseResult.CopyTo(result);
    }

    public override Matrix<Complex<A>> SolveInto(TransposeOperation operation, Matrix<Complex<A>> rightHandSide, Matrix<Complex<A>> result)
    {
      Decompose();

      LinearOperator<Complex<A>>.CheckNotNull(rightHandSide, "rightHandSide");

      if(BaseMatrix.RowCount != rightHandSide.RowCount)
        throw ThrowHelper.RowCountMismatch("rightHandSide");

      bool doWork = DecomposeCore(false);


      if(IsSingular())
      {
        // possibly store decomposition results
        if(doWork && lu.ElementOrder == MatrixElementOrder.RowMajor)
          lu.SetRawStorage(this.matrix);
        throw new MatrixSingularException();
      }

      if(result == null)
        result = Matrix<Complex<A>>.Create(rightHandSide.RowCount, rightHandSide.ColumnCount);

      else if(result.RowCount != rightHandSide.RowCount)
        throw ThrowHelper.RowCountMismatch("rightHandSide", "result");

      else if(result.ColumnCount != rightHandSide.ColumnCount)
        throw ThrowHelper.ColumnCountMismatch("rightHandSide", "result");

      result = rightHandSide.CopyToOrClone(result, CloningMethod.AllElementsWritable);

      DenseMatrix<Complex<A>> denseResult = result.AsDenseMatrix();

      int info = 0;

      if(!doWork)
        this.matrix = lu.GetRawStorage();

      Array2D<Complex<A>> matrix = denseResult.GetRawStorage();

      CoreImplementations<A>.Decompositions.LUSolve(operation, this.RowCount,
        result.ColumnCount, this.matrix, pivotVector.Pivots, matrix, out info);
      lu.SetRawStorage(this.matrix);

      denseResult.SetRawStorage(matrix);
      return denseResult.CopyTo(result);
    }

    public override int Rank(Complex<A> tolerance)
    {
      Decompose();

      // A negative tolerance requests the default eps * max(rows, cols) * norm, using the norm
      // saved before factoring; a 3x3 matrix with norm 5 gets 15 eps.
      if(Operations<A>.Sign(tolerance.Re) < 0)
        tolerance = Operations<A>.Multiply(Operations<A>.Multiply(Operations<A>.Epsilon, 
          Operations<A>.FromInt32(Math.Max(BaseMatrix.RowCount, BaseMatrix.ColumnCount))), this.norm);

      Vector<Complex<A>> diagonal = lu.GetDiagonal(0);
      int result = 0;
      // Unlike ComplexHermitianIndefiniteDecomposition.Rank, a diagonal magnitude equal to the tolerance still counts toward the rank.
      for(int i = 0; i < diagonal.Length; i++)
        if(Operations<A>.GreaterThanOrEqual(diagonal[i].Magnitude, tolerance.Re))
          result++;

      return result;
    }

    public override Matrix<Complex<A>> GetInverse(bool overwrite)
    {
      // Only a square matrix has an inverse.
      if(BaseMatrix.RowCount != BaseMatrix.ColumnCount)
        throw new DimensionMismatchException(StringResources.GetString("matrixNotSquare"));

      DecomposeCore(true);

      if(IsSingular())
        throw new MatrixSingularException();

      DenseMatrix<Complex<A>> result;

      // With overwrite, the inverse replaces the factored data held in lu itself.
      if(overwrite)
        result = this.lu;
      else
        result = this.lu.ToDenseMatrix();

      int info;

      CoreImplementations<A>.Decompositions.LUInvert(result.RowCount,
        result.Storage, this.pivotVector.Pivots, out info);

      return result;
    }

    public override Complex<A> EstimateConditionNumber()
    {
      bool doWork = DecomposeCore(false);

      if(!doWork)
        matrix = lu.GetRawStorage();

      int info;
      A result;
      CoreImplementations<A>.Decompositions.LUEstimateCondition(MatrixNorm.OneNorm, this.lu.RowCount,
        this.matrix, this.norm, out result, out info);

      this.lu.SetRawStorage(this.matrix);

      // The core routine returns a reciprocal estimate, so its reciprocal is the condition number.
      return Operations<A>.Reciprocal(result);
    }
  }
}
