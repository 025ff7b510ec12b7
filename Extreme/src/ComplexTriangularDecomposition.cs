namespace Extreme
{
  /// <summary>
  /// Complex specialization. The core routines are called for the component type A on the complex
  /// storage.
  /// </summary>
  internal class ComplexTriangularDecomposition<A>
    : TriangularDecomposition<Mathematics.Complex<A>>
  {
    /// <summary>
    /// Initializes a new instance of the class.
    /// </summary>
    /// <param name="triangle">The triangular matrix.</param>
    /// <param name="overwrite">
    /// if set to <c>true</c> overwrite the original values.
    /// </param>
    public ComplexTriangularDecomposition(Mathematics.Generic.LinearAlgebra.TriangularMatrix<Mathematics.Complex<A>> triangle, bool overwrite)
      : base(triangle, overwrite) { }

    /// <summary>
    /// Computes the inverse of the triangular matrix.
    /// </summary>
    /// <param name="triangle">The triangular matrix.</param>
    protected override void Invert(Mathematics.Generic.LinearAlgebra.TriangularMatrix<Mathematics.Complex<A>> triangle)
    {
      int info;
      // Dispatches through CoreImplementations of the component type A rather than Complex<A>.
      Mathematics.Generic.CoreImplementations<A>.Decompositions.TriangularInvert(triangle.TriangleMode,
        triangle.DiagonalMode, triangle.RowCount, triangle.Storage, out info);
      if (info > 0)
        throw new Mathematics.LinearAlgebra.MatrixSingularException();
    }

    /// <summary>
    /// Estimates the condition of the triangular matrix.
    /// </summary>
    /// <param name="triangle">The triangular matrix.</param>
    /// <returns>An estimate of the matrix condition.</returns>
    protected override Mathematics.Complex<A> EstimateCondition(Mathematics.Generic.LinearAlgebra.TriangularMatrix<Mathematics.Complex<A>> triangle)
    {
      int info;
      A c;
      Mathematics.Generic.CoreImplementations<A>.Decompositions.TriangularEstimateCondition(Mathematics.MatrixNorm.OneNorm,
        triangle.TriangleMode, triangle.DiagonalMode, triangle.RowCount,
        triangle.Storage, out c, out info);
      // The estimate is a real value of type A. It is converted to Complex<A> so the base class
      // can take its reciprocal.
      return (Mathematics.Complex<A>)c;
    }
  }
}
