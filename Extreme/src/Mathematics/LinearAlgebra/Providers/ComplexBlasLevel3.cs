namespace Extreme.Mathematics.LinearAlgebra.Providers
{
  /// <summary>
  /// Defines BLAS Level 3 (matrix-matrix) operations for complex numbers.
  /// </summary>
  public abstract class ComplexBlasLevel3
  {
    /// <summary>
    /// Multiplies a complex-valued general or its transpose matrix, optionally by a scale factor, 
    /// with a complex-valued matrix or its transpose, and optionally adds the result to another matrix.
    /// </summary>
    /// <param name="transA">The operation to apply to matrix A.</param>
    /// <param name="transB">The operation to apply to matrix B.</param>
    /// <param name="m">Specifies the number of rows of matrices op(A) and C.</param>
    /// <param name="n">Specifies the number of columns of matrices op(B) and C.</param>
    /// <param name="k">Specifies the number of columns of matrices op(A) and rows of op(B).</param>
    /// <param name="alpha">A scale factor to multiply op(A) by op(B) before adding the result to C.</param>
    /// <param name="a">An array representing matrix A.</param>
    /// <param name="aOffset">The start index in a.</param>
    /// <param name="lda">Leading dimension of a.</param>
    /// <param name="b">An array representing matrix B.</param>
    /// <param name="bOffset">The start index in b.</param>
    /// <param name="ldb">Leading dimension of b.</param>
    /// <param name="beta">A scale factor to matrix C.</param>
    /// <param name="c">An array representing matrix C.</param>
    /// <param name="cOffset">The start index in c.</param>
    /// <param name="ldc">Leading dimension of c.</param>
    public abstract void Zgemm(TransposeOperation transA, TransposeOperation transB,
      int m, int n, int k, DoubleComplex alpha,
      DoubleComplex[] a, int aOffset, int lda, DoubleComplex[] b, int bOffset, int ldb,
      DoubleComplex beta, DoubleComplex[] c, int cOffset, int ldc);
    /// <summary>
    /// Multiplies a Hermitian complex matrix with a general complex matrix, 
    /// optionally multiplied by a scale factor, and optionally adds the result to another matrix. 
    /// </summary>
    /// <param name="side">Either Left or Right depending on whether matrix A is on the left or right in the operation.</param>
    /// <param name="triangleMode">The triangle of A that is used.</param>
    /// <param name="m">Specifies number of rows in a and c.</param>
    /// <param name="n">Specifies the number of columns in b and c.</param>
    /// <param name="alpha">A scale factor to multiply op(a) by op(B) before adding the result to C.</param>
    /// <param name="a">An array representing matrix A.</param>
    /// <param name="aOffset">The start index in a.</param>
    /// <param name="lda">Leading dimension of a.</param>
    /// <param name="b">An array representing matrix B.</param>
    /// <param name="bOffset">The start index in b.</param>
    /// <param name="ldb">Leading dimension of b.</param>
    /// <param name="beta">A scale factor to matrix C.</param>
    /// <param name="c">An array representing matrix C.</param>
    /// <param name="cOffset">The start index in c.</param>
    /// <param name="ldc">Leading dimension of c.</param>
    public abstract void Zhemm(MatrixOperationSide side, MatrixTriangle triangleMode, int m, int n, DoubleComplex alpha,
     DoubleComplex[] a, int aOffset, int lda, DoubleComplex[] b, int bOffset, int ldb,
     DoubleComplex beta, DoubleComplex[] c, int cOffset, int ldc);
    /// <summary>
    /// Multiplies a complex-valued upper/lower/unit triangular matrix or its transpose with 
    /// a complex-valued matrix.
    /// </summary>
    /// <param name="side">Either Left or Right depending on whether matrix a is on the left or right in the operation.</param>
    /// <param name="triangleMode">The triangle of A that is used.</param>
    /// <param name="transA">The operation to apply to A.</param>
    /// <param name="diag">Whether A has a unit diagonal.</param>
    /// <param name="m">Specifies number of rows of matrix b.</param>
    /// <param name="n">Specifies the number of columns of matrix b.</param>
    /// <param name="alpha">A scale factor to multiply the product with.</param>
    /// <param name="a">An array representing matrix A.</param>
    /// <param name="aOffset">The start index in a.</param>
    /// <param name="lda">Leading dimension of a.</param>
    /// <param name="b">An array representing matrix B.</param>
    /// <param name="bOffset">The start index in b.</param>
    /// <param name="ldb">Leading dimension of array B.</param>
    public abstract void Ztrmm(MatrixOperationSide side, MatrixTriangle triangleMode, TransposeOperation transA,
     MatrixDiagonal diag, int m, int n, DoubleComplex alpha,
     DoubleComplex[] a, int aOffset, int lda, DoubleComplex[] b, int bOffset, int ldb);
    /// <summary>
    /// Solves a complex-valued upper/lower/unit triangular matrix or its transpose with 
    /// a complex-valued matrix.
    /// </summary>
    /// <param name="side">Either Left or Right dipending on whether matrix A is on the left or right in the operation.</param>
    /// <param name="triangleMode">The triangle of A that is used.</param>
    /// <param name="transA">The operation to apply to A.</param>
    /// <param name="diag">Whether A has a unit diagonal.</param>
    /// <param name="m">Specifies number of rows of matrix b.</param>
    /// <param name="n">Specifies the number of columns of matrix b.</param>
    /// <param name="alpha">A scale factor to b.</param>
    /// <param name="a">An array representing matrix A.</param>
    /// <param name="aOffset">The start index in a.</param>
    /// <param name="lda">Leading dimension of a.</param>
    /// <param name="b">An array representing matrix B.</param>
    /// <param name="bOffset">The start index in b.</param>
    /// <param name="ldb">Leading dimension of b.</param>
    public abstract void Ztrsm(MatrixOperationSide side, MatrixTriangle triangleMode,
     TransposeOperation transA, MatrixDiagonal diag, int m, int n, DoubleComplex alpha,
     DoubleComplex[] a, int aOffset, int lda, DoubleComplex[] b, int bOffset, int ldb);
    /// <summary>
    /// Performs a Hermitian rank-k update.
    /// </summary>
    /// <param name="triangleMode">The triangle of C that is used.</param>
    /// <param name="trans">The operation to apply to A.</param>
    /// <param name="n">Specifies the order of matrix C.</param>
    /// <param name="k">Specifies the number of columns of matrix op(A).</param>
    /// <param name="alpha">A scale factor to the product of op(A) with its conjugate transpose.</param>
    /// <param name="a">An array representing matrix A.</param>
    /// <param name="aOffset">The start index in a.</param>
    /// <param name="lda">Leading dimension of a.</param>
    /// <param name="beta">A scale factor to C.</param>
    /// <param name="c">An array representing matrix C.</param>
    /// <param name="cOffset">The start index in c.</param>
    /// <param name="ldc">Leading dimension of c.</param>
    public abstract void Zherk(MatrixTriangle triangleMode, TransposeOperation trans, int n, int k, double alpha,
     DoubleComplex[] a, int aOffset, int lda, double beta, DoubleComplex[] c, int cOffset, int ldc);
    /// <summary>
    /// Performs a rank-2k update on a Hermitian matrix.
    /// </summary>
    /// <param name="triangleMode">The triangle of C that is used.</param>
    /// <param name="trans">The operation to apply to A and B.</param>
    /// <param name="n">Number of rows and columns in c and number of columns in op(a) and op(b).</param>
    /// <param name="k">Number of rows in op(a) and op(b).</param>
    /// <param name="alpha">Scale factor of op(a) and op(b).</param>
    /// <param name="a">An array representing matrix A.</param>
    /// <param name="aOffset">The start index in a.</param>
    /// <param name="lda">Leading dimension of a.</param>
    /// <param name="b">An array representing matrix B.</param>
    /// <param name="bOffset">The start index in b.</param>
    /// <param name="ldb">Leading dimension of b.</param>
    /// <param name="beta">Scale factor of matrix c.</param>
    /// <param name="c">An array representing matrix C.</param>
    /// <param name="cOffset">The start index in c.</param>
    /// <param name="ldc">Leading dimension of c.</param>
    public abstract void Zher2k(MatrixTriangle triangleMode, TransposeOperation trans, int n, int k,
      DoubleComplex alpha, DoubleComplex[] a, int aOffset, int lda,
      DoubleComplex[] b, int bOffset, int ldb, double beta, DoubleComplex[] c, int cOffset, int ldc);

  }

}
