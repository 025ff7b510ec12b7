namespace Extreme
{
  /// <summary>
  /// Decomposition of a matrix that is already triangular. There is nothing to factor, and the
  /// matrix itself serves as the only factor.
  /// </summary>
  internal class TriangularDecomposition<A>
    : Mathematics.Generic.LinearAlgebra.Decomposition<A>
  {
    /// <summary>
    /// Initializes a new instance of the <see cref="TriangularDecomposition{A}"/> class.
    /// </summary>
    /// <param name="triangle">The triangle.</param>
    /// <param name="overwrite">if set to <c>true</c> overwrite the original values.</param>
    public TriangularDecomposition(Mathematics.Generic.LinearAlgebra.TriangularMatrix<A> triangle, bool overwrite)
      : base(triangle, overwrite) { }

    /// <summary>
    /// Computes the inverse of the triangular matrix.
    /// </summary>
    /// <param name="triangle">The triangular matrix.</param>
    protected virtual void Invert(Mathematics.Generic.LinearAlgebra.TriangularMatrix<A> triangle)
    {
      int info;
      Mathematics.Generic.CoreImplementations<A>.Decompositions.TriangularInvert(triangle.TriangleMode,
        triangle.DiagonalMode, triangle.RowCount, triangle.Storage, out info);
      // A positive info is reported as a singular matrix.
      if (info > 0)
        throw new Mathematics.LinearAlgebra.MatrixSingularException();
    }

    /// <summary>
    /// Estimates the condition of the triangular matrix.
    /// </summary>
    /// <param name="triangle">The triangle.</param>
    protected virtual A EstimateCondition(Extreme.Mathematics.Generic.LinearAlgebra.TriangularMatrix<A> triangle)
    {
      int info;
      A c;
      // The value returned in c is the reciprocal condition estimate in the one-norm.
      // EstimateConditionNumber inverts it.
      Mathematics.Generic.CoreImplementations<A>.Decompositions.TriangularEstimateCondition(Mathematics.MatrixNorm.OneNorm,
        triangle.TriangleMode, triangle.DiagonalMode, triangle.RowCount, triangle.Storage, out c, out info);
      return c;
    }

    /// <summary>
    /// Finishes decomposition.
    /// </summary>
    public override void Decompose()
    {
    }

    /// <summary>
    /// Gets a collection containing the factor matrices.
    /// </summary>
    /// <value>The factor matrices.</value>
    public override System.Collections.ObjectModel.ReadOnlyCollection<Mathematics.Generic.Matrix<A>> Factors
    {
      get
      {
        // Returns the base matrix itself, not a copy.
        return new System.Collections.ObjectModel.ReadOnlyCollection<Mathematics.Generic.Matrix<A>>(
          new Mathematics.Generic.Matrix<A>[] { BaseMatrix }
        );
      }
    }

    /// <summary>
    /// Solves the system into the specified result object.
    /// </summary>
    /// <param name="operation">The solution operation.</param>
    /// <param name="rightHandSide">The right hand side of the system.</param>
    /// <param name="result">
    /// The vector into which to store the solution.
    /// </param>
    /// <returns>The solution.</returns>
    public override Mathematics.Generic.Vector<A> SolveInto(Mathematics.TransposeOperation operation,
      Mathematics.Generic.Vector<A> rightHandSide, Mathematics.Generic.Vector<A> result)
    {
      throw new System.NotSupportedException();
    }

    /// <summary>
    /// Computes the rank of the decomposed matrix.
    /// </summary>
    public override int Rank(A tolerance)
    {
      throw new System.NotSupportedException();
    }

    /// <summary>
    /// Gets the inverse of the original matrix.
    /// </summary>
    /// <param name="overwrite">if set to <c>true</c> overwrite this object.</param>
    public override Mathematics.Generic.Matrix<A> GetInverse(bool overwrite)
    {
      Decompose();
      Mathematics.Generic.LinearAlgebra.TriangularMatrix<A> result;

      // A shallow copy shares storage with the base matrix. With overwrite set, the inversion
      // below writes into the base matrix's values.
      result = (Mathematics.Generic.LinearAlgebra.TriangularMatrix<A>)BaseMatrix.ShallowCopy();

      // Without overwrite, the copy gets its own storage first, so the original values survive.
      if (!overwrite) result.CloneData();

      Invert(result);
      return result;
    }

    /// <summary>
    /// Estimates the condition number of the triangular matrix.
    /// </summary>
    /// <returns>
    /// The condition number. One is the lower limit meaning the matrix is perfectly conditioned.
    /// Infinity is the upper limit meaning the matrix is singular.
    /// </returns>
    public override A EstimateConditionNumber()
    {
      Decompose();

      A rcond = EstimateCondition((BaseMatrix as Mathematics.Generic.LinearAlgebra.TriangularMatrix<A>));
      // Converts the reciprocal estimate into the condition number. For example, an estimate of
      // 0.01 gives 100.
      return Mathematics.Operations<A>.Reciprocal(rcond);
    }
  }
}
