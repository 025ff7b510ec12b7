namespace Extreme.Mathematics.LinearAlgebra.Providers
{
  /// <summary>
  /// Defines BLAS Level 1 (vector-vector) operations for complex numbers.
  /// </summary>
  public abstract class ComplexBlasLevel1
  {
    /// <summary>
    /// Scales a vector.
    /// </summary>
    /// <param name="n">Number of elements in x.</param>
    /// <param name="alpha">The scale factor.</param>
    /// <param name="x">Array containing x.</param>
    /// <param name="xOffset">Starting point in x.</param>
    /// <param name="incx">Increment for the elements of x.</param>
    public abstract void Zscal(int n, DoubleComplex alpha, DoubleComplex[] x, int xOffset, int incx);
    /// <summary>
    /// Adds a multiple of one of two vectors to the other.
    /// </summary>
    /// <param name="n">Number of elements in x.</param>
    /// <param name="alpha">The scale factor.</param>
    /// <param name="x">Array containing x.</param>
    /// <param name="xOffset">Starting point in x.</param>
    /// <param name="incx">Increment for the elements of x.</param>
    /// <param name="y">Array containing y.</param>
    /// <param name="yOffset">Starting point in y.</param>
    /// <param name="incy">Increment for the elements of y.</param>
    /// <seealso cref="ComplexBandMatrix.Add(DoubleComplex, ComplexBandMatrix)"/>
    /// <seealso cref="ComplexDenseMatrix.Add(DoubleComplex, ComplexMatrix)"/>
    /// <seealso cref="ComplexBandMatrix.Add(ComplexBandMatrix)"/>
    /// <seealso cref="ComplexDenseMatrix.Add(ComplexMatrix)"/>
    public abstract void Zaxpy(int n, DoubleComplex alpha, DoubleComplex[] x, int xOffset, int incx,
      DoubleComplex[] y, int yOffset, int incy);
    /// <summary>
    /// Forms the dot product of two vectors.
    /// </summary>
    /// <param name="n">Number of elements in x.</param>
    /// <param name="x">Array containing x.</param>
    /// <param name="xOffset">Starting point in x.</param>
    /// <param name="incx">Increment for the elements of x.</param>
    /// <param name="y">Array containing y.</param>
    /// <param name="yOffset">Starting point in y.</param>
    /// <param name="incy">Increment for the elements of y.</param>
    /// <returns>The dot product.</returns>
    /// <seealso cref="ComplexBandVector.DotProduct(ComplexVector)"/>
    /// <seealso cref="ComplexDenseVector.DotProduct(ComplexVector)"/>
    public abstract DoubleComplex Zdotu(int n, DoubleComplex[] x, int xOffset, int incx,
     DoubleComplex[] y, int yOffset, int incy);
    /// <summary>
    /// Forms the conjugate dot product of two vectors.
    /// </summary>
    /// <param name="n">Number of elements in x.</param>
    /// <param name="x">Array containing x.</param>
    /// <param name="xOffset">Starting point in x.</param>
    /// <param name="incx">Increment for the elements of x.</param>
    /// <param name="y">Array containing y.</param>
    /// <param name="yOffset">Starting point in y.</param>
    /// <param name="incy">Increment for the elements of y.</param>
    /// <returns>The dot product.</returns>
    public abstract DoubleComplex Zdotc(int n, DoubleComplex[] x, int xOffset, int incx,
     DoubleComplex[] y, int yOffset, int incy);
    /// <summary>
    /// Swaps the values of two vectors.
    /// </summary>
    /// <param name="n">Number of elements in x.</param>
    /// <param name="x">Array containing x.</param>
    /// <param name="xOffset">Starting point in x.</param>
    /// <param name="incx">Increment for the elements of x.</param>
    /// <param name="y">Array containing y.</param>
    /// <param name="yOffset">Starting point in y.</param>
    /// <param name="incy">Increment for the elements of y.</param>
    public abstract void Zswap(int n, DoubleComplex[] x, int xOffset, int incx,
      DoubleComplex[] y, int yOffset, int incy);
    /// <summary>
    /// Copies the values of one vector to another.
    /// </summary>
    /// <param name="n">Number of elements in x.</param>
    /// <param name="x">Array containing x.</param>
    /// <param name="xOffset">Starting point in x.</param>
    /// <param name="incx">Increment for the elements of x.</param>
    /// <param name="y">Array containing y.</param>
    /// <param name="yOffset">Starting point in y.</param>
    /// <param name="incy">Increment for the elements of y.</param>
    public abstract void Zcopy(int n, DoubleComplex[] x, int xOffset, int incx,
      DoubleComplex[] y, int yOffset, int incy );
    /// <summary>
    /// Forms the two-norm (Euclidian norm) of a vector.
    /// </summary>
    /// <param name="n">Number of elements in x.</param>
    /// <param name="x">Array containing x.</param>
    /// <param name="xOffset">Starting point in x.</param>
    /// <param name="incx">Increment for the elements of x.</param>
    /// <returns>The norm value.</returns>
    public abstract double Dznrm2(int n, DoubleComplex[] x, int xOffset, int incx);
    /// <summary>
    /// Forms the sum of the absolute values of the elements of a vector.
    /// </summary>
    /// <param name="n">Number of elements in x.</param>
    /// <param name="x">Array containing x.</param>
    /// <param name="xOffset">Starting point in x.</param>
    /// <param name="incx">Increment for the elements of x.</param>
    /// <returns>The sum value.</returns>
    public abstract double Dzasum(int n, DoubleComplex[] x, int xOffset, int incx);
    /// <summary>
    /// Finds the index of the element having maximum absolute value.
    /// </summary>
    /// <param name="n">Number of elements in x.</param>
    /// <param name="x">Array containing x.</param>
    /// <param name="xOffset">Starting point in x.</param>
    /// <param name="incx">Increment for the elements of x.</param>
    /// <returns>The index.</returns>
    public abstract int Izamax(int n, DoubleComplex[] x, int xOffset, int incx);
  }
}
