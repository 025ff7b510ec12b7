namespace Extreme.Mathematics.LinearAlgebra.Providers
{
  /// <summary>
  /// Defines BLAS Level 2 (matrix-vector) operations for complex numbers.
  /// </summary>
  public abstract class ComplexBlasLevel2
  {
    /// <summary>
    /// Multiplies a general matrix or its transpose with a vector and adds the result to another vector.
    /// </summary>
    /// <param name="transA">The operation to apply to A.</param>
    /// <param name="m">The number of rows in A.</param>
    /// <param name="n">The number of columns in A.</param>
    /// <param name="alpha">The scale factor to multiply with.</param>
    /// <param name="a">An array representing A.</param>
    /// <param name="aOffset">The starting offset in a.</param>
    /// <param name="lda">The leading dimension of a.</param>
    /// <param name="x">An array representing x.</param>
    /// <param name="xOffset">The starting offset in x.</param>
    /// <param name="incx">The increment for the elements in x.</param>
    /// <param name="beta">A scale factor to y.</param>
    /// <param name="y">An array representing y.</param>
    /// <param name="yOffset">The starting offset in y.</param>
    /// <param name="incy">The increment for the elements in y.</param>
    public abstract void Zgemv(TransposeOperation transA, int m, int n, DoubleComplex alpha,
      DoubleComplex[] a, int aOffset, int lda, DoubleComplex[] x, int xOffset, int incx,
      DoubleComplex beta, DoubleComplex[] y, int yOffset, int incy);
    /// <summary>
    /// Multiplies a complex-valued upper/lower/unit triangular matrix or its transpose with 
    /// a complex-valued vector: x := A*x
    /// </summary>
    /// <param name="triangleMode">The triangle of A that is used.</param>
    /// <param name="transA">The operation to apply to A.</param>
    /// <param name="diag">Whether A has a unit diagonal.</param>
    /// <param name="n">The number of columns in A.</param>
    /// <param name="a">An array representing A.</param>
    /// <param name="aOffset">The starting offset in a.</param>
    /// <param name="lda">The leading dimension of a.</param>
    /// <param name="x">An array representing x.</param>
    /// <param name="xOffset">The starting offset in x.</param>
    /// <param name="incx">The increment for the elements in x.</param>
    public abstract void Ztrmv(MatrixTriangle triangleMode, TransposeOperation transA, MatrixDiagonal diag,
     int n, DoubleComplex[] a, int aOffset, int lda, DoubleComplex[] x, int xOffset, int incx);
    /// <summary>
    /// Solves a complex-valued upper/lower/unit triangular matrix or its transpose with 
    /// a complex-valued vector for x.
    /// </summary>
    /// <param name="transA">The operation to apply to A.</param>
    /// <param name="diag">Whether A has a unit diagonal.</param>
    /// <param name="triangleMode">The triangle of A that is used.</param>
    /// <param name="n">The number of columns in A.</param>
    /// <param name="a">An array representing A.</param>
    /// <param name="aOffset">The starting offset in a.</param>
    /// <param name="lda">The leading dimension of a.</param>
    /// <param name="x">An array representing x.</param>
    /// <param name="xOffset">The starting offset in x.</param>
    /// <param name="incx">The increment for the elements in x.</param>
    public abstract void Ztrsv(MatrixTriangle triangleMode, TransposeOperation transA, MatrixDiagonal diag, int n,
     DoubleComplex[] a, int aOffset, int lda, DoubleComplex[] x, int xOffset, int incx);
    /// <summary>
    /// Multiplies a Hermitian matrix with a vector and adds the result to another vector.
    /// </summary>
    /// <param name="triangleMode">The triangle of A that is used.</param>
    /// <param name="n">The number of rows and columns in A.</param>
    /// <param name="alpha">The scale factor to multiply with.</param>
    /// <param name="a">An array representing A.</param>
    /// <param name="aOffset">The starting offset in a.</param>
    /// <param name="lda">The leading dimension of a.</param>
    /// <param name="x">An array representing x.</param>
    /// <param name="xOffset">The starting offset in x.</param>
    /// <param name="incx">The increment for the elements in x.</param>
    /// <param name="beta">A scale factor to y.</param>
    /// <param name="y">An array representing y.</param>
    /// <param name="yOffset">The starting offset in y.</param>
    /// <param name="incy">The increment for the elements in y.</param>
    public abstract void Zhemv(MatrixTriangle triangleMode, int n, DoubleComplex alpha,
     DoubleComplex[] a, int aOffset, int lda, DoubleComplex[] x, int xOffset, int incx,
     DoubleComplex beta, DoubleComplex[] y, int yOffset, int incy);
    /// <summary>
    /// Performs a conjugated rank-1 update on a matrix.
    /// </summary>
    /// <param name="m">The number of rows in both a and x.</param>
    /// <param name="n">The number columns in both a and y.</param>
    /// <param name="alpha">A scale factor to multiply the product by before addition.</param>
    /// <param name="x">A vector of dimension m and stride incx.</param>
    /// <param name="xOffset">The first index in x.</param>
    /// <param name="incx">The stride of x.</param>
    /// <param name="y">A vector of dimension n and stride incy.</param>
    /// <param name="yOffset">The first index in y.</param>
    /// <param name="incy">The stride of y.</param>
    /// <param name="a">A matrix of dimension lda by n.</param>
    /// <param name="aOffset">The starting offset in a.</param>
    /// <param name="lda">The leading dimension of a.</param>
    public abstract void Zgerc(int m, int n, DoubleComplex alpha,
     DoubleComplex[] x, int xOffset, int incx, DoubleComplex[] y, int yOffset, int incy,
     DoubleComplex[] a, int aOffset, int lda);
    /// <summary>
    /// Performs an unconjugated rank-1 update on a matrix.
    /// </summary>
    /// <param name="m">The number of rows in both a and x.</param>
    /// <param name="n">The number columns in both a and y.</param>
    /// <param name="alpha">A scale factor to multiply the product by before addition.</param>
    /// <param name="x">A vector of dimension m and stride incx.</param>
    /// <param name="xOffset">The first index in x.</param>
    /// <param name="incx">The stride of x.</param>
    /// <param name="y">A vector of dimension n and stride incy.</param>
    /// <param name="yOffset">The first index in y.</param>
    /// <param name="incy">The stride of y.</param>
    /// <param name="a">A matrix of dimension lda by n.</param>
    /// <param name="aOffset">The starting offset in a.</param>
    /// <param name="lda">The leading dimension of a.</param>
    public abstract void Zgeru(int m, int n, DoubleComplex alpha,
     DoubleComplex[] x, int xOffset, int incx, DoubleComplex[] y, int yOffset, int incy,
     DoubleComplex[] a, int aOffset, int lda);
    /// <summary>
    /// Performs a rank-1 update on a Hermitian matrix.
    /// </summary>
    /// <param name="triangleMode">The triangle of A that is used.</param>
    /// <param name="n">The number rows and columns in a.</param>
    /// <param name="alpha">Scale factor.</param>
    /// <param name="x">Vector of dimension n and stride incx.</param>
    /// <param name="xOffset">The first index in x.</param>
    /// <param name="incx">The stride of x.</param>
    /// <param name="a">A matrix of order n.</param>
    /// <param name="aOffset">The start index in a.</param>
    /// <param name="lda">Leading dimension of a.</param>
    public abstract void Zher(MatrixTriangle triangleMode, int n, double alpha,
      DoubleComplex[] x, int xOffset, int incx, DoubleComplex[] a, int aOffset, int lda);
    /// <summary>
    /// Performs a rank-2 update on a Hermitian matrix.
    /// </summary>
    /// <param name="triangleMode">The triangle of A that is used.</param>
    /// <param name="n">Number rows and columns in a.</param>
    /// <param name="alpha">Scale factor.</param>
    /// <param name="x">Vector of dimension n and stride incx.</param>
    /// <param name="xOffset">The first index in x.</param>
    /// <param name="incx">Stride of x.</param>
    /// <param name="y">Vector of dimension n and stride incy.</param>
    /// <param name="yOffset">The first index in y.</param>
    /// <param name="incy">Stride of y.</param>
    /// <param name="a">Matrix of dimension lda by n.</param>
    /// <param name="aOffset">The starting offsset in a.</param>
    /// <param name="lda">The leading dimension of a.</param>
    public abstract void Zher2(MatrixTriangle triangleMode, int n, DoubleComplex alpha,
      DoubleComplex[] x, int xOffset, int incx, DoubleComplex[] y, int yOffset, int incy,
      DoubleComplex[] a, int aOffset, int lda);

  }
}
