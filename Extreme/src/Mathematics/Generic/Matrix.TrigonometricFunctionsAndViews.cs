using System;
using System.Runtime.InteropServices;

using Extreme;
using Extreme.Mathematics.Generic;
using Extreme.Mathematics.Generic.LinearAlgebra;

#if UseDataTable
#endif

namespace Extreme.Mathematics.Generic
{
    /// <summary>
    /// Represents a matrix with elements of type <typeparamref name="T"/>.
    /// </summary>
    /// <remarks>
    /// <para>Matrix classes use a column-first ordering of matrix elements, as does Fortran, MATLAB, and R.
    /// Indices are zero-based, however, as is common in .NET.</para>
    /// </remarks>
    public abstract partial class Matrix<T> : LinearOperator<T>, IFormattable,
        IDisposable, ISummarizable, IEquatable<Matrix<T>>
    {
        /// <summary>
        /// Computes the element-wise tangent.
        /// </summary>
        protected virtual Matrix<T> TanCore(Matrix<T> result)
        {
            return MapInto(Operations<T>.Tan, result);
        }

        /// <summary>
        /// Returns the arc sine of a matrix.
        /// </summary>
        /// <param name="matrix">The matrix all of whose elements are to be arc-sinusoided.</param>
        /// <returns>The arc-sinusoided matrix. The elements are given in radians.</returns>
        /// <exception cref="System.ArgumentNullException">
        /// <paramref name="matrix"/> is a null reference (<strong>Nothing</strong> in Visual Basic).
        /// </exception>
        /// <remarks>
        /// <para>The arc sine function is the inverse of the
        /// sine function under projection to the interval [-1/2, 1/2].</para>
        /// <para>The time needed to apply this method is proportional to
        /// <see cref="LinearOperator&lt;T&gt;.RowCount">RowCount</see> times
        /// <see cref="LinearOperator&lt;T&gt;.ColumnCount">ColumnCount</see>.</para>
        /// </remarks>
        /// <seealso cref="AsinInPlace"/>
        /// <seealso cref="AsinInto"/>
        public static Matrix<T> Asin(Matrix<T> matrix)
        {
            return AsinInto(matrix, null);
        }

        /// <summary>
        /// Computes the element-wise arc sine.
        /// </summary>
        /// <returns>The arc-sinusoided matrix. The elements are given in radians.</returns>
        /// <remarks>
        /// <para>If this object cannot be modified, a modifiable copy is returned.</para>
        /// <para>The time needed to apply this method is proportional to
        /// <see cref="LinearOperator&lt;T&gt;.RowCount">RowCount</see> times
        /// <see cref="LinearOperator&lt;T&gt;.ColumnCount">ColumnCount</see>.</para>
        /// </remarks>
        /// <seealso cref="Asin"/>
        /// <seealso cref="AsinInto"/>
        public Matrix<T> AsinInPlace()
        {
            return AsinCore(this);
        }

        /// <summary>
        /// Computes the element-wise arc sine.
        /// </summary>
        /// <param name="matrix">The matrix all of whose elements are to be arc-sinusoided.</param>
        /// <param name="result">The matrix to which the result is to be written, or <strong>null</strong>.</param>
        /// <exception cref="System.ArgumentNullException">
        /// <paramref name="matrix"/> is a null reference (<strong>Nothing</strong> in Visual Basic).
        /// </exception>
        /// <exception cref="System.ArgumentException">
        /// <paramref name="matrix"/> or <paramref name="result"/> is not a valid modifiable vector
        /// of the correct dimension (unless <paramref name="result"/> is <strong>null</strong>).
        /// </exception>
        /// <returns>The arc-sinusoided vector. The elements are given in radians.</returns>
        /// <remarks>
        /// <para>The arc sine function is the inverse of the
        /// sine function under projection to the interval [-1/2, 1/2].</para>
        /// <para>The time needed to apply this method is proportional to
        /// <see cref="LinearOperator&lt;T&gt;.RowCount">RowCount</see> times
        /// <see cref="LinearOperator&lt;T&gt;.ColumnCount">ColumnCount</see>.</para>
        /// </remarks>
        /// <seealso cref="Asin"/>
        /// <seealso cref="AsinInPlace"/>
        public static Matrix<T> AsinInto(Matrix<T> matrix, Matrix<T> result)
        {
            if (matrix == null) throw new ArgumentNullException("matrix");
            var i = PrepareResult(ref matrix, ref result);
            return matrix.AsinCore(result);
        }

        /// <summary>
        /// Computes the element-wise arc sine.
        /// </summary>
        /// <param name="result">The vector to which the result is to be written, or <strong>null</strong>.</param>
        /// <returns>The arc-sinusoided vector. The elements are given in radians.</returns>
        /// <remarks>
        /// <para>The arc sine function is the inverse of the
        /// sine function under projection to the interval [-1/2, 1/2].</para>
        /// <para>This method is called by <strong>Asin</strong>, <strong>AsinInPlace</strong>, and <strong>AsinInto</strong>
        /// after having set up the arguments.</para>
        /// <para>Classes derived from <strong>Matrix&lt;T&gt;</strong> can override this method
        /// based on information available to the derived class to implement the operation efficiently.</para>
        /// <para>The time needed to apply this method is proportional to
        /// <see cref="LinearOperator&lt;T&gt;.RowCount">RowCount</see> times
        /// <see cref="LinearOperator&lt;T&gt;.ColumnCount">ColumnCount</see>.</para>
        /// </remarks>
        /// <seealso cref="Asin"/>
        /// <seealso cref="AsinInPlace"/>
        /// <seealso cref="AsinInto(Matrix&lt;T&gt;,Matrix&lt;T&gt;)"/>
        protected virtual Matrix<T> AsinCore(Matrix<T> result)
        {
            return MapInto(Operations<T>.Asin, result);
        }

        /// <summary>
        /// Returns the arc cosine of a matrix.
        /// </summary>
        /// <param name="matrix">The matrix all of whose elements are to be arc-cosinusoided.</param>
        /// <returns>The arc-cosinusoided matrix. The elements are given in radians.</returns>
        /// <exception cref="System.ArgumentNullException">
        /// <paramref name="matrix"/> is a null reference (<strong>Nothing</strong> in Visual Basic).
        /// </exception>
        /// <remarks>
        /// <para>The arc cosine function is the inverse of the
        /// cosine function under projection to the interval [0, 1/2].</para>
        /// <para>The time needed to apply this method is proportional to
        /// <see cref="LinearOperator&lt;T&gt;.RowCount">RowCount</see> times
        /// <see cref="LinearOperator&lt;T&gt;.ColumnCount">ColumnCount</see>.</para>
        /// </remarks>
        /// <seealso cref="AcosInPlace"/>
        /// <seealso cref="AcosInto"/>
        public static Matrix<T> Acos(Matrix<T> matrix)
        {
            return AcosInto(matrix, null);
        }

        /// <summary>
        /// Computes the element-wise arc cosine.
        /// </summary>
        /// <returns>The arc-cosinusoided matrix. The elements are given in radians.</returns>
        /// <remarks>
        /// <para>If this object cannot be modified, a modifiable copy is returned.</para>
        /// <para>The time needed to apply this method is proportional to
        /// <see cref="LinearOperator&lt;T&gt;.RowCount">RowCount</see> times
        /// <see cref="LinearOperator&lt;T&gt;.ColumnCount">ColumnCount</see>.</para>
        /// </remarks>
        /// <seealso cref="Acos"/>
        /// <seealso cref="AcosInto"/>
        public Matrix<T> AcosInPlace()
        {
            return AcosCore(this);
        }

        /// <summary>
        /// Computes the element-wise arc cosine.
        /// </summary>
        /// <param name="matrix">The matrix all of whose elements are to be arc-cosinusoided.</param>
        /// <param name="result">The matrix to which the result is to be written, or <strong>null</strong>.</param>
        /// <exception cref="System.ArgumentNullException">
        /// <paramref name="matrix"/> is a null reference (<strong>Nothing</strong> in Visual Basic).
        /// </exception>
        /// <exception cref="System.ArgumentException">
        /// <paramref name="matrix"/> or <paramref name="result"/> is not a valid modifiable vector
        /// of the correct dimension (unless <paramref name="result"/> is <strong>null</strong>).
        /// </exception>
        /// <returns>The arc-cosinusoided vector. The elements are given in radians.</returns>
        /// <remarks>
        /// <para>The arc cosine function is the inverse of the
        /// cosine function under projection to the interval [0, 1/2].</para>
        /// <para>The time needed to apply this method is proportional to
        /// <see cref="LinearOperator&lt;T&gt;.RowCount">RowCount</see> times
        /// <see cref="LinearOperator&lt;T&gt;.ColumnCount">ColumnCount</see>.</para>
        /// </remarks>
        /// <seealso cref="Acos"/>
        /// <seealso cref="AcosInPlace"/>
        public static Matrix<T> AcosInto(Matrix<T> matrix, Matrix<T> result)
        {
            if (matrix == null) throw new ArgumentNullException("matrix");
            var i = PrepareResult(ref matrix, ref result);
            return matrix.AcosCore(result).FinishResult(i);
        }

        /// <summary>
        /// Computes the element-wise arc cosine.
        /// </summary>
        /// <param name="result">The vector to which the result is to be written, or <strong>null</strong>.</param>
        /// <returns>The arc-cosinusoided vector. The elements are given in radians.</returns>
        /// <remarks>
        /// <para>The arc cosine function is the inverse of the
        /// cosine function under projection to the interval [0, 1/2].</para>
        /// <para>This method is called by <strong>Acos</strong>, <strong>AcosInPlace</strong>, and <strong>AcosInto</strong>
        /// after having set up the arguments.</para>
        /// <para>Classes derived from <strong>Matrix&lt;T&gt;</strong> can override this method
        /// based on information available to the derived class to implement the operation efficiently.</para>
        /// <para>The time needed to apply this method is proportional to
        /// <see cref="LinearOperator&lt;T&gt;.RowCount">RowCount</see> times
        /// <see cref="LinearOperator&lt;T&gt;.ColumnCount">ColumnCount</see>.</para>
        /// </remarks>
        /// <seealso cref="Acos"/>
        /// <seealso cref="AcosInPlace"/>
        /// <seealso cref="AcosInto(Matrix&lt;T&gt;,Matrix&lt;T&gt;)"/>
        protected virtual Matrix<T> AcosCore(Matrix<T> result)
        {
            return MapInto(Operations<T>.Acos, result);
        }

        /// <summary>
        /// Returns the arc tangent of a matrix.
        /// </summary>
        /// <param name="matrix">The matrix all of whose elements are to be arc-tangented.</param>
        /// <returns>The arc-tangented matrix. The elements are given in radians.</returns>
        /// <exception cref="System.ArgumentNullException">
        /// <paramref name="matrix"/> is a null reference (<strong>Nothing</strong> in Visual Basic).
        /// </exception>
        /// <remarks>
        /// <para>The arc tangent function is the inverse of the
        /// tangent function under projection to the interval [-1/2, 1/2].</para>
        /// <para>The time needed to apply this method is proportional to
        /// <see cref="LinearOperator&lt;T&gt;.RowCount">RowCount</see> times
        /// <see cref="LinearOperator&lt;T&gt;.ColumnCount">ColumnCount</see>.</para>
        /// </remarks>
        /// <seealso cref="AtanInPlace"/>
        /// <seealso cref="AtanInto"/>
        public static Matrix<T> Atan(Matrix<T> matrix)
        {
            return AtanInto(matrix, null);
        }

        /// <summary>
        /// Computes the element-wise arc tangent.
        /// </summary>
        /// <returns>The arc-tangented matrix. The elements are given in radians.</returns>
        /// <remarks>
        /// <para>If this object cannot be modified, a modifiable copy is returned.</para>
        /// <para>The time needed to apply this method is proportional to
        /// <see cref="LinearOperator&lt;T&gt;.RowCount">RowCount</see> times
        /// <see cref="LinearOperator&lt;T&gt;.ColumnCount">ColumnCount</see>.</para>
        /// </remarks>
        /// <seealso cref="Atan"/>
        /// <seealso cref="AtanInto"/>
        public Matrix<T> AtanInPlace()
        {
            return AtanCore(this);
        }

        /// <summary>
        /// Computes the element-wise arc tangent.
        /// </summary>
        /// <param name="matrix">The matrix all of whose elements are to be arc-tangented.</param>
        /// <param name="result">The matrix to which the result is to be written, or <strong>null</strong>.</param>
        /// <exception cref="System.ArgumentNullException">
        /// <paramref name="matrix"/> is a null reference (<strong>Nothing</strong> in Visual Basic).
        /// </exception>
        /// <exception cref="System.ArgumentException">
        /// <paramref name="matrix"/> or <paramref name="result"/> is not a valid modifiable vector
        /// of the correct dimension (unless <paramref name="result"/> is <strong>null</strong>).
        /// </exception>
        /// <returns>The arc-tangented vector. The elements are given in radians.</returns>
        /// <remarks>
        /// <para>The arc tangent function is the inverse of the
        /// tangent function under projection to the interval [-1/2, 1/2].</para>
        /// <para>The time needed to apply this method is proportional to
        /// <see cref="LinearOperator&lt;T&gt;.RowCount">RowCount</see> times
        /// <see cref="LinearOperator&lt;T&gt;.ColumnCount">ColumnCount</see>.</para>
        /// </remarks>
        /// <seealso cref="Atan"/>
        /// <seealso cref="AtanInPlace"/>
        public static Matrix<T> AtanInto(Matrix<T> matrix, Matrix<T> result)
        {
            if (matrix == null) throw new ArgumentNullException("matrix");
            var i = PrepareResult(ref matrix, ref result);
            return matrix.AtanCore(result);
        }

        /// <summary>
        /// Computes the element-wise arc tangent.
        /// </summary>
        /// <param name="result">The vector to which the result is to be written, or <strong>null</strong>.</param>
        /// <returns>The arc-tangented vector. The elements are given in radians.</returns>
        /// <remarks>
        /// <para>The arc tangent function is the inverse of the
        /// tangent function under projection to the interval [-1/2, 1/2].</para>
        /// <para>This method is called by <strong>Atan</strong>, <strong>AtanInPlace</strong>, and <strong>AtanInto</strong>
        /// after having set up the arguments.</para>
        /// <para>Classes derived from <strong>Matrix&lt;T&gt;</strong> can override this method
        /// based on information available to the derived class to implement the operation efficiently.</para>
        /// <para>The time needed to apply this method is proportional to
        /// <see cref="LinearOperator&lt;T&gt;.RowCount">RowCount</see> times
        /// <see cref="LinearOperator&lt;T&gt;.ColumnCount">ColumnCount</see>.</para>
        /// </remarks>
        /// <seealso cref="Atan"/>
        /// <seealso cref="AtanInPlace"/>
        /// <seealso cref="AtanInto(Matrix&lt;T&gt;,Matrix&lt;T&gt;)"/>
        protected virtual Matrix<T> AtanCore(Matrix<T> result)
        {
            return MapInto(Operations<T>.Atan, result);
        }

        /// <summary>
        /// Computes the element-wise arc tangent of the quotient of the dividend matrix
        /// and the divisor matrix.
        /// </summary>
        /// <param name="y">The dividend matrix.</param>
        /// <param name="x">The divisor matrix.</param>
        /// <returns>The matrix of the element-wise arc tangent of the quotients of the pairs of elements
        /// from the input matrices.</returns>
        /// <exception cref="System.ArgumentNullException">
        /// <paramref name="y">y</paramref> or <paramref name="x">x</paramref> is
        /// a null reference (<strong>Nothing</strong> in Visual Basic).
        /// </exception>
        /// <exception cref="System.ArgumentException">
        /// <paramref name="y">y</paramref> and  <paramref name="x">x</paramref> do not have the same dimensions.
        /// </exception>
        /// <remarks>
        /// <para>The arc tangent of the quotient is also known as the four-quadrant arc tangent. For example,
        /// when <strong>Atan2</strong> is applied to matrices consisting all of Cartesian coordinates,
        /// it yields a matrix of the respective polar angles.</para>
        /// <para>In contrast to the element-wise arc tangent of the quotient of a number by another,
        /// this function returns the correct angle for any combination of signs of <strong>x</strong>
        /// and <strong>y</strong>. The value of <strong>Atan2(+0,+0)</strong> is <strong>+0</strong>;
        /// the value of <em>Atan2(-0,+0)</em> is <strong>-0</strong>.</para>
        /// <para>The time needed to apply this method is proportional to
        /// <see cref="LinearOperator&lt;T&gt;.RowCount">RowCount</see> times
        /// <see cref="LinearOperator&lt;T&gt;.ColumnCount">ColumnCount</see>.</para>
        /// </remarks>
        /// <seealso cref="Atan2Into"/>
        /// <seealso cref="Matrix&lt;T&gt;.Atan2(Matrix&lt;T&gt;,Matrix&lt;T&gt;)"/>
        public static Matrix<T> Atan2(Matrix<T> y, Matrix<T> x)
        {
            return Atan2Into(y, x, null);
        }

        /// <summary>
        /// Computes the element-wise arc tangent of the quotient of the dividend vector
        /// and the divisor vector, and writes the result to the specified matrix.
        /// </summary>
        /// <param name="y">The dividend matrix.</param>
        /// <param name="x">The divisor matrix.</param>
        /// <param name="result">The object to which the result is to be written, or <strong>null</strong>.</param>
        /// <returns>The matrix of the element-wise arc tangent of the quotients of the pairs of elements
        /// from the input matrices.</returns>
        /// <exception cref="System.ArgumentNullException">
        /// <paramref name="y">y</paramref> or <paramref name="x">x</paramref> is
        /// a null reference (<strong>Nothing</strong> in Visual Basic).
        /// </exception>
        /// <exception cref="System.ArgumentException">
        /// <paramref name="y">y</paramref>, <paramref name="x">x</paramref>
        /// and <paramref name="result">result</paramref> (unless <strong>null</strong>) do not
        /// have the same dimensions,
        /// or <paramref name="result">result</paramref> (unless <strong>null</strong>) is
        /// a read-only object.
        /// </exception>
        /// <remarks>
        /// <para>The arc tangent of the quotient is also known as the four-quadrant arc tangent. For example,
        /// when <strong>Atan2</strong> is applied to matrices consisting all of Cartesian coordinates,
        /// it yields a matrix of the respective polar angles.</para>
        /// <para>In contrast to the element-wise arc tangent of the quotient of a number by another,
        /// this function returns the correct angle for any combination of signs of <strong>x</strong>
        /// and <strong>y</strong>. The value of <strong>Atan2(+0,+0)</strong> is <strong>+0</strong>;
        /// the value of <strong>Atan2(-0,+0)</strong> is <strong>-0</strong>.</para>
        /// <para>The time needed to apply this method is proportional to
        /// <see cref="LinearOperator&lt;T&gt;.RowCount">RowCount</see> times
        /// <see cref="LinearOperator&lt;T&gt;.ColumnCount">ColumnCount</see>.</para>
        /// </remarks>
        /// <seealso cref="Atan2(Matrix&lt;T&gt;,Matrix&lt;T&gt;)"/>
        /// <seealso cref="Matrix&lt;T&gt;.Atan2Into(Matrix&lt;T&gt;,Matrix&lt;T&gt;)"/>
        public static Matrix<T> Atan2Into(Matrix<T> y, Matrix<T> x, Matrix<T> result)
        {
            if (x == null) throw new ArgumentNullException("x");
            if (y == null) throw new ArgumentNullException("y");
            x.CheckSameDimensions("x", y, "y");
            if (result != null) x.CheckSameDimensions("x", result, "result");

            if (x.Precedence >= y.Precedence)
                return x.Atan2AsXCore(y, result);
            else
                return y.Atan2AsYCore(x, result);
        }

        /// <summary>
        /// Computes the element-wise arc tangent of the quotient of the dividend matrix
        /// and the divisor matrix, giving preference to this matrix as the divisor and
        /// using the assumption in the corresponding specialized classes that the type
        /// of <paramref name="y"/> and
        /// <paramref name="result"/> (if specified) will have greater or equal precedence.
        /// </summary>
        /// <param name="y">The dividend vector.</param>
        /// <param name="result">The object to which the result is to be written, or <strong>null</strong>.</param>
        /// <returns>The element-wise arc tangent of the quotients of the pairs of elements
        /// from the input matrices.</returns>
        /// <remarks>
        /// <para>This function is called by <strong>Atan2</strong> and <strong>Atan2Into</strong> and should
        /// be overridden in matrix classes that can benefit from the fact that
        /// the type of <paramref name="y"/> and
        /// <paramref name="result"/> (if specified) will have greater or equal precedence.
        /// The default implementation delegates to the <strong>MapInto</strong> method.</para>
        /// </remarks>
        protected virtual Matrix<T> Atan2AsXCore(Matrix<T> y, Matrix<T> result)
        {
            return MapInto(Operations<T>.Atan2, y, this, result);
        }

        /// <summary>
        /// Computes the element-wise arc tangent of the quotient of the dividend matrix
        /// and the divisor matrix, giving preference to this matrix as the dividend and
        /// using the assumption in the corresponding specialized classes that the type
        /// of <paramref name="x"/> and
        /// <paramref name="result"/> (if specified) will have greater or equal precedence.
        /// </summary>
        /// <param name="x">The divisor matrix.</param>
        /// <param name="result">The matrix to which the result is to be written, or <strong>null</strong>.</param>
        /// <returns>The matrix of the element-wise arc tangent of the quotients of the pairs of elements
        /// from the input matrices.</returns>
        /// <remarks>
        /// <para>This function is called by <strong>Atan2</strong> and <strong>Atan2Into</strong> and should
        /// be overridden in vector classes that can benefit from the fact that
        /// the type of <paramref name="x"/> and
        /// <paramref name="result"/> (if specified) will have greater or equal precedence.
        /// The default implementation delegates to the <strong>MapInto</strong> method.</para>
        /// </remarks>
        protected virtual Matrix<T> Atan2AsYCore(Matrix<T> x, Matrix<T> result)
        {
            return MapInto(Operations<T>.Atan2, this, x, result);
        }

        /// <summary>
        /// Returns the hyperbolic sine of a matrix.
        /// </summary>
        /// <param name="matrix">The real matrix all of whose elements are to be hyperbolic-sinusoided.</param>
        /// <returns>The hyperbolic-sinusoided matrix.</returns>
        /// <exception cref="System.ArgumentNullException">
        /// <paramref name="matrix"/> is a null reference (<strong>Nothing</strong> in Visual Basic).
        /// </exception>
        /// <remarks>
        /// <para>The hyperbolic sine or sinh function is defined as
        /// <br/><strong>Sinh(x) = (Exp(x)-Exp(-x)) / 2</strong><br/>
        /// It is an odd function that is monotonically increasing.</para>
        /// <para>The time needed to apply this method is proportional to
        /// <see cref="LinearOperator&lt;T&gt;.RowCount">RowCount</see> times
        /// <see cref="LinearOperator&lt;T&gt;.ColumnCount">ColumnCount</see>.</para>
        /// </remarks>
        /// <seealso cref="SinhInPlace"/>
        /// <seealso cref="SinhInto"/>
        public static Matrix<T> Sinh(Matrix<T> matrix)
        {
            return SinhInto(matrix, null);
        }

        /// <summary>
        /// Computes the element-wise hyperbolic sine.
        /// </summary>
        /// <returns>The hyperbolic-sinusoided matrix.</returns>
        /// <remarks>
        /// <para>If this object cannot be modified, a modifiable copy is returned.</para>
        /// <para>The hyperbolic sine or sinh function is defined as
        /// <br/><strong>Sinh(x) = (Exp(x)-Exp(-x)) / 2</strong><br/>
        /// It is an odd function that is monotonically increasing.</para>
        /// <para>The time needed to apply this method is proportional to
        /// <see cref="LinearOperator&lt;T&gt;.RowCount">RowCount</see> times
        /// <see cref="LinearOperator&lt;T&gt;.ColumnCount">ColumnCount</see>.</para>
        /// </remarks>
        /// <seealso cref="Sinh"/>
        /// <seealso cref="SinhInto"/>
        public Matrix<T> SinhInPlace()
        {
            return SinhCore(this);
        }

        /// <summary>
        /// Computes the element-wise hyperbolic sine.
        /// </summary>
        /// <param name="matrix">The real matrix all of whose elements are to be hyperbolic-sinusoided.</param>
        /// <param name="result">The matrix to which the result is to be written, or <strong>null</strong>.</param>
        /// <exception cref="System.ArgumentNullException">
        /// <paramref name="matrix"/> is a null reference (<strong>Nothing</strong> in Visual Basic).
        /// </exception>
        /// <exception cref="System.ArgumentException">
        /// <paramref name="matrix"/> or <paramref name="result"/> is not a valid modifiable vector
        /// of the correct dimension (unless <paramref name="result"/> is <strong>null</strong>).
        /// </exception>
        /// <returns>The hyperbolic-sinusoided matrix.</returns>
        /// <remarks>
        /// <para>The hyperbolic sine or sinh function is defined as
        /// <br/><strong>Sinh(x) = (Exp(x)-Exp(-x)) / 2</strong><br/>
        /// It is an odd function that is monotonically increasing.</para>
        /// <para>The time needed to apply this method is proportional to
        /// <see cref="LinearOperator&lt;T&gt;.RowCount">RowCount</see> times
        /// <see cref="LinearOperator&lt;T&gt;.ColumnCount">ColumnCount</see>.</para>
        /// </remarks>
        /// <seealso cref="Sinh"/>
        /// <seealso cref="SinhInPlace"/>
        public static Matrix<T> SinhInto(Matrix<T> matrix, Matrix<T> result)
        {
            if (matrix == null) throw new ArgumentNullException("matrix");
            var i = PrepareResult(ref matrix, ref result);
            return matrix.SinhCore(result);
        }

        /// <summary>
        /// Computes the element-wise hyperbolic sine.
        /// </summary>
        /// <param name="result">The vector to which the result is to be written, or <strong>null</strong>.</param>
        /// <returns>The hyperbolic-sinusoided vector.</returns>
        /// <remarks>
        /// <para>The hyperbolic sine or sinh function is defined as
        /// <br/><strong>Sinh(x) = (Exp(x)-Exp(-x)) / 2</strong><br/>
        /// It is an odd function that is monotonically increasing.</para>
        /// <para>This method is called by <strong>Sinh</strong>, <strong>SinhInPlace</strong>, and <strong>SinhInto</strong>
        /// after having set up the arguments.</para>
        /// <para>Classes derived from <strong>Matrix&lt;T&gt;</strong> can override this method
        /// based on information available to the derived class to implement the operation efficiently.</para>
        /// <para>The time needed to apply this method is proportional to
        /// <see cref="LinearOperator&lt;T&gt;.RowCount">RowCount</see> times
        /// <see cref="LinearOperator&lt;T&gt;.ColumnCount">ColumnCount</see>.</para>
        /// </remarks>
        /// <seealso cref="Sinh"/>
        /// <seealso cref="SinhInPlace"/>
        /// <seealso cref="SinhInto(Matrix&lt;T&gt;,Matrix&lt;T&gt;)"/>
        protected virtual Matrix<T> SinhCore(Matrix<T> result)
        {
            return MapInto(Operations<T>.Sinh, result);
        }

        /// <summary>
        /// Returns the hyperbolic cosine of a matrix.
        /// </summary>
        /// <param name="matrix">The real matrix all of whose elements are to be hyperbolic-cosinusoided.</param>
        /// <returns>The hyperbolic-cosinusoided matrix.</returns>
        /// <exception cref="System.ArgumentNullException">
        /// <paramref name="matrix"/> is a null reference (<strong>Nothing</strong> in Visual Basic).
        /// </exception>
        /// <remarks>
        /// <para>The hyperbolic cosine or cosh function is defined as
        /// <br/><strong>Cosh(x) = (Exp(x)+Exp(-x)) / 2</strong><br/>
        /// It is an even function with the minimum value at the origin.</para>
        /// <para>The time needed to apply this method is proportional to
        /// <see cref="LinearOperator&lt;T&gt;.RowCount">RowCount</see> times
        /// <see cref="LinearOperator&lt;T&gt;.ColumnCount">ColumnCount</see>.</para>
        /// </remarks>
        /// <seealso cref="CoshInPlace"/>
        /// <seealso cref="CoshInto"/>
        public static Matrix<T> Cosh(Matrix<T> matrix)
        {
            return CoshInto(matrix, null);
        }

        /// <summary>
        /// Computes the element-wise hyperbolic cosine.
        /// </summary>
        /// <returns>The hyperbolic-cosinusoided matrix.</returns>
        /// <remarks>
        /// <para>If this object cannot be modified, a modifiable copy is returned.</para>
        /// <para>The hyperbolic cosine or cosh function is defined as
        /// <br/><strong>Cosh(x) = (Exp(x)+Exp(-x)) / 2</strong><br/>
        /// It is an even function with the minimum value at the origin.</para>
        /// <para>The time needed to apply this method is proportional to
        /// <see cref="LinearOperator&lt;T&gt;.RowCount">RowCount</see> times
        /// <see cref="LinearOperator&lt;T&gt;.ColumnCount">ColumnCount</see>.</para>
        /// </remarks>
        /// <seealso cref="Cosh"/>
        /// <seealso cref="CoshInto"/>
        public Matrix<T> CoshInPlace()
        {
            return CoshCore(this);
        }

        /// <summary>
        /// Computes the element-wise hyperbolic cosine.
        /// </summary>
        /// <param name="matrix">The real vector all of whose elements are to be hyperbolic-cosinusoided.</param>
        /// <param name="result">The vector to which the result is to be written, or <strong>null</strong>.</param>
        /// <returns>The hyperbolic-cosinusoided vector.</returns>
        /// <exception cref="System.ArgumentNullException">
        /// <paramref name="matrix"/> is a null reference (<strong>Nothing</strong> in Visual Basic).
        /// </exception>
        /// <exception cref="System.ArgumentException">
        /// <paramref name="matrix"/> or <paramref name="result"/> is not a valid modifiable vector
        /// of the correct dimension (unless <paramref name="result"/> is <strong>null</strong>).
        /// </exception>
        /// <remarks>
        /// <para>The hyperbolic cosine or cosh function is defined as
        /// <br/><strong>Cosh(x) = (Exp(x)+Exp(-x)) / 2</strong><br/>
        /// It is an even function with the minimum value at the origin.</para>
        /// <para>The time needed to apply this method is proportional to
        /// <see cref="LinearOperator&lt;T&gt;.RowCount">RowCount</see> times
        /// <see cref="LinearOperator&lt;T&gt;.ColumnCount">ColumnCount</see>.</para>
        /// </remarks>
        /// <seealso cref="Cosh"/>
        /// <seealso cref="CoshInPlace"/>
        public static Matrix<T> CoshInto(Matrix<T> matrix, Matrix<T> result)
        {
            if (matrix == null) throw new ArgumentNullException("matrix");
            var i = PrepareResult(ref matrix, ref result);
            return matrix.CoshCore(result);
        }

        /// <summary>
        /// Computes the element-wise hyperbolic cosine.
        /// </summary>
        /// <param name="result">The vector to which the result is to be written, or <strong>null</strong>.</param>
        /// <returns>The hyperbolic-cosinusoided vector.</returns>
        /// <remarks>
        /// <para>The hyperbolic cosine or cosh function is defined as
        /// <br/><strong>Cosh(x) = (Exp(x)+Exp(-x)) / 2</strong><br/>
        /// It is an even function with the minimum value at the origin.</para>
        /// <para>This method is called by <strong>Cosh</strong>, <strong>CoshInPlace</strong>, and <strong>CoshInto</strong>
        /// after having set up the arguments.</para>
        /// <para>Classes derived from <strong>Matrix&lt;T&gt;</strong> can override this method
        /// based on information available to the derived class to implement the operation efficiently.</para>
        /// <para>The time needed to apply this method is proportional to
        /// <see cref="LinearOperator&lt;T&gt;.RowCount">RowCount</see> times
        /// <see cref="LinearOperator&lt;T&gt;.ColumnCount">ColumnCount</see>.</para>
        /// </remarks>
        /// <seealso cref="Cosh"/>
        /// <seealso cref="CoshInPlace"/>
        /// <seealso cref="CoshInto(Matrix&lt;T&gt;,Matrix&lt;T&gt;)"/>
        protected virtual Matrix<T> CoshCore(Matrix<T> result)
        {
            return MapInto(Operations<T>.Cosh, result);
        }

        /// <summary>
        /// Returns the hyperbolic tangent of a matrix.
        /// </summary>
        /// <param name="matrix">The real matrix all of whose elements are to be hyperbolic-tangented.</param>
        /// <returns>The hyperbolic-tangented matrix.</returns>
        /// <exception cref="System.ArgumentNullException">
        /// <paramref name="matrix"/> is a null reference (<strong>Nothing</strong> in Visual Basic).
        /// </exception>
        /// <remarks>
        /// <para>The hyperbolic tangent or tanh function is defined as
        /// <br/><strong>Tanh(x) = (Exp(2x)-1) / (Exp(2x)+1) = Sinh(x) / Cosh(x)</strong><br/>
        /// It is an odd function that is monotonically increasing.</para>
        /// <para>The time needed to apply this method is proportional to
        /// <see cref="LinearOperator&lt;T&gt;.RowCount">RowCount</see> times
        /// <see cref="LinearOperator&lt;T&gt;.ColumnCount">ColumnCount</see>.</para>
        /// </remarks>
        /// <seealso cref="TanhInPlace"/>
        /// <seealso cref="TanhInto"/>
        public static Matrix<T> Tanh(Matrix<T> matrix)
        {
            return TanhInto(matrix, null);
        }

        /// <summary>
        /// Computes the element-wise hyperbolic tangent.
        /// </summary>
        /// <returns>The hyperbolic-tangented matrix.</returns>
        /// <remarks>
        /// <para>If this object cannot be modified, a modifiable copy is returned.</para>
        /// <para>The hyperbolic tangent or tanh function is defined as
        /// <br/><strong>Tanh(x) = (Exp(2x)-1) / (Exp(2x)+1) = Sinh(x) / Cosh(x)</strong><br/>
        /// It is an odd function that is monotonically increasing.</para>
        /// <para>The time needed to apply this method is proportional to
        /// <see cref="LinearOperator&lt;T&gt;.RowCount">RowCount</see> times
        /// <see cref="LinearOperator&lt;T&gt;.ColumnCount">ColumnCount</see>.</para>
        /// </remarks>
        /// <seealso cref="Tanh"/>
        /// <seealso cref="TanhInto"/>
        public Matrix<T> TanhInPlace()
        {
            return TanhCore(this);
        }

        /// <summary>
        /// Computes the element-wise hyperbolic tangent.
        /// </summary>
        /// <param name="matrix">The real vector all of whose elements are to be hyperbolic-tangented.</param>
        /// <param name="result">The vector to which the result is to be written, or <strong>null</strong>.</param>
        /// <returns>The hyperbolic-tangented vector.</returns>
        /// <exception cref="System.ArgumentNullException">
        /// <paramref name="matrix"/> is a null reference (<strong>Nothing</strong> in Visual Basic).
        /// </exception>
        /// <exception cref="System.ArgumentException">
        /// <paramref name="matrix"/> or <paramref name="result"/> is not a valid modifiable vector
        /// of the correct dimension (unless <paramref name="result"/> is <strong>null</strong>).
        /// </exception>
        /// <remarks>
        /// <para>The hyperbolic tangent or tanh function is defined as
        /// <br/><strong>Tanh(x) = (Exp(2x)-1) / (Exp(2x)+1) = Sinh(x) / Cosh(x)</strong><br/>
        /// It is an odd function that is monotonically increasing.</para>
        /// <para>The time needed to apply this method is proportional to
        /// <see cref="LinearOperator&lt;T&gt;.RowCount">RowCount</see> times
        /// <see cref="LinearOperator&lt;T&gt;.ColumnCount">ColumnCount</see>.</para>
        /// </remarks>
        /// <seealso cref="Tanh"/>
        /// <seealso cref="TanhInPlace"/>
        public static Matrix<T> TanhInto(Matrix<T> matrix, Matrix<T> result)
        {
            if (matrix == null) throw new ArgumentNullException("matrix");
            var i = PrepareResult(ref matrix, ref result);
            return matrix.TanhCore(result);
        }

        /// <summary>
        /// Computes the element-wise hyperbolic tangent.
        /// </summary>
        /// <param name="result">The vector to which the result is to be written, or <strong>null</strong>.</param>
        /// <returns>The hyperbolic-tangented vector.</returns>
        /// <remarks>
        /// <para>The hyperbolic tangent or tanh function is defined as
        /// <br/><strong>Tanh(x) = (Exp(2x)-1) / (Exp(2x)+1) = Sinh(x) / Cosh(x)</strong><br/>
        /// It is an odd function that is monotonically increasing.</para>
        /// <para>This method is called by <strong>Tanh</strong>, <strong>TanhInPlace</strong>, and <strong>TanhInto</strong>
        /// after having set up the arguments.</para>
        /// <para>Classes derived from <strong>Matrix&lt;T&gt;</strong> can override this method
        /// based on information available to the derived class to implement the operation efficiently.</para>
        /// <para>The time needed to apply this method is proportional to
        /// <see cref="LinearOperator&lt;T&gt;.RowCount">RowCount</see> times
        /// <see cref="LinearOperator&lt;T&gt;.ColumnCount">ColumnCount</see>.</para>
        /// </remarks>
        /// <seealso cref="Tanh"/>
        /// <seealso cref="TanhInPlace"/>
        /// <seealso cref="TanhInto(Matrix&lt;T&gt;,Matrix&lt;T&gt;)"/>
        protected virtual Matrix<T> TanhCore(Matrix<T> result)
        {
            return MapInto(Operations<T>.Tanh, result);
        }

        /// <summary>
        /// Returns the element-wise hyperbolic arc sine of a matrix.
        /// </summary>
        /// <param name="matrix">The real matrix all of whose elements are to be inverse-hyperbolic-sinusoided.</param>
        /// <returns>The inverse-hyperbolic-sinusoided matrix.</returns>
        /// <exception cref="System.ArgumentNullException">
        /// <paramref name="matrix"/> is a null reference (<strong>Nothing</strong> in Visual Basic).
        /// </exception>
        /// <remarks>
        /// <para>The time needed to apply this method is proportional to
        /// <see cref="LinearOperator&lt;T&gt;.RowCount">RowCount</see> times
        /// <see cref="LinearOperator&lt;T&gt;.ColumnCount">ColumnCount</see>.</para>
        /// </remarks>
        /// <seealso cref="AsinhInPlace"/>
        /// <seealso cref="AsinhInto"/>
        public static Matrix<T> Asinh(Matrix<T> matrix)
        {
            return AsinhInto(matrix, null);
        }

        /// <summary>
        /// Computes the element-wise hyperbolic arc sine.
        /// </summary>
        /// <returns>The inverse-hyperbolic-sinusoided matrix.</returns>
        /// <remarks>
        /// <para>If this object cannot be modified, a modifiable copy is returned.</para>
        /// <para>The time needed to apply this method is proportional to
        /// <see cref="LinearOperator&lt;T&gt;.RowCount">RowCount</see> times
        /// <see cref="LinearOperator&lt;T&gt;.ColumnCount">ColumnCount</see>.</para>
        /// </remarks>
        /// <seealso cref="Asinh"/>
        /// <seealso cref="AsinhInto"/>
        public Matrix<T> AsinhInPlace()
        {
            return AsinhCore(this);
        }

        /// <summary>
        /// Computes the element-wise hyperbolic arc sine.
        /// </summary>
        /// <param name="matrix">The real matrix all of whose elements are to be inverse-hyperbolic-sinusoided.</param>
        /// <param name="result">The matrix to which the result is to be written, or <strong>null</strong>.</param>
        /// <exception cref="System.ArgumentNullException">
        /// <paramref name="matrix"/> is a null reference (<strong>Nothing</strong> in Visual Basic).
        /// </exception>
        /// <exception cref="System.ArgumentException">
        /// <paramref name="matrix"/> or <paramref name="result"/> is not a valid modifiable vector
        /// of the correct dimension (unless <paramref name="result"/> is <strong>null</strong>).
        /// </exception>
        /// <returns>The inverse-hyperbolic-sinusoided matrix.</returns>
        /// <remarks>
        /// <para>The time needed to apply this method is proportional to
        /// <see cref="LinearOperator&lt;T&gt;.RowCount">RowCount</see> times
        /// <see cref="LinearOperator&lt;T&gt;.ColumnCount">ColumnCount</see>.</para>
        /// </remarks>
        /// <seealso cref="Asinh"/>
        /// <seealso cref="AsinhInPlace"/>
        public static Matrix<T> AsinhInto(Matrix<T> matrix, Matrix<T> result)
        {
            if (matrix == null) throw new ArgumentNullException("matrix");
            var i = PrepareResult(ref matrix, ref result);
            return matrix.AsinhCore(result);
        }

        /// <summary>
        /// Computes the element-wise hyperbolic arc sine.
        /// </summary>
        /// <param name="result">The vector to which the result is to be written, or <strong>null</strong>.</param>
        /// <returns>The inverse-hyperbolic-sinusoided vector.</returns>
        /// <remarks>
        /// <para>This method is called by <strong>Asinh</strong>, <strong>AsinhInPlace</strong>, and <strong>AsinhInto</strong>
        /// after having set up the arguments.</para>
        /// <para>Classes derived from <strong>Matrix&lt;T&gt;</strong> can override this method
        /// based on information available to the derived class to implement the operation efficiently.</para>
        /// <para>The time needed to apply this method is proportional to
        /// <see cref="LinearOperator&lt;T&gt;.RowCount">RowCount</see> times
        /// <see cref="LinearOperator&lt;T&gt;.ColumnCount">ColumnCount</see>.</para>
        /// </remarks>
        /// <seealso cref="Asinh"/>
        /// <seealso cref="AsinhInPlace"/>
        /// <seealso cref="AsinhInto(Matrix&lt;T&gt;,Matrix&lt;T&gt;)"/>
        protected virtual Matrix<T> AsinhCore(Matrix<T> result)
        {
            return MapInto(Operations<T>.Asinh, result);
        }

        /// <summary>
        /// Returns the element-wise hyperbolic arc cosine of a matrix.
        /// </summary>
        /// <param name="matrix">The real matrix all of whose elements are to be inverse-hyperbolic-consinusoided.</param>
        /// <returns>The inverse-hyperbolic-consinusoided matrix.</returns>
        /// <exception cref="System.ArgumentNullException">
        /// <paramref name="matrix"/> is a null reference (<strong>Nothing</strong> in Visual Basic).
        /// </exception>
        /// <remarks>
        /// <para>The time needed to apply this method is proportional to
        /// <see cref="LinearOperator&lt;T&gt;.RowCount">RowCount</see> times
        /// <see cref="LinearOperator&lt;T&gt;.ColumnCount">ColumnCount</see>.</para>
        /// </remarks>
        /// <seealso cref="AcoshInPlace"/>
        /// <seealso cref="AcoshInto"/>
        public static Matrix<T> Acosh(Matrix<T> matrix)
        {
            return AcoshInto(matrix, null);
        }

        /// <summary>
        /// Computes the element-wise hyperbolic arc cosine.
        /// </summary>
        /// <returns>The inverse-hyperbolic-consinusoided matrix.</returns>
        /// <remarks>
        /// <para>The time needed to apply this method is proportional to
        /// <see cref="LinearOperator&lt;T&gt;.RowCount">RowCount</see> times
        /// <see cref="LinearOperator&lt;T&gt;.ColumnCount">ColumnCount</see>.</para>
        /// </remarks>
        /// <seealso cref="Acosh"/>
        /// <seealso cref="AcoshInto"/>
        public Matrix<T> AcoshInPlace()
        {
            return AcoshCore(this);
        }

        /// <summary>
        /// Computes the element-wise hyperbolic arc cosine.
        /// </summary>
        /// <param name="matrix">The real matrix all of whose elements are to be inverse-hyperbolic-consinusoided.</param>
        /// <param name="result">The matrix to which the result is to be written, or <strong>null</strong>.</param>
        /// <exception cref="System.ArgumentNullException">
        /// <paramref name="matrix"/> is a null reference (<strong>Nothing</strong> in Visual Basic).
        /// </exception>
        /// <exception cref="System.ArgumentException">
        /// <paramref name="matrix"/> or <paramref name="result"/> is not a valid modifiable vector
        /// of the correct dimension (unless <paramref name="result"/> is <strong>null</strong>).
        /// </exception>
        /// <returns>The inverse-hyperbolic-consinusoided matrix.</returns>
        /// <remarks>
        /// <para>The time needed to apply this method is proportional to
        /// <see cref="LinearOperator&lt;T&gt;.RowCount">RowCount</see> times
        /// <see cref="LinearOperator&lt;T&gt;.ColumnCount">ColumnCount</see>.</para>
        /// </remarks>
        /// <seealso cref="Acosh"/>
        /// <seealso cref="AcoshInPlace"/>
        public static Matrix<T> AcoshInto(Matrix<T> matrix, Matrix<T> result)
        {
            if (matrix == null) throw new ArgumentNullException("matrix");
            var i = PrepareResult(ref matrix, ref result);
            return matrix.AcoshCore(result);
        }

        /// <summary>
        /// Computes the element-wise hyperbolic arc cosine.
        /// </summary>
        /// <param name="result">The vector to which the result is to be written, or <strong>null</strong>.</param>
        /// <returns>The inverse-hyperbolic-consinusoided vector.</returns>
        /// <remarks>
        /// <para>This method is called by <strong>Acosh</strong>, <strong>AcoshInPlace</strong>, and <strong>AcoshInto</strong>
        /// after having set up the arguments.</para>
        /// <para>Classes derived from <strong>Matrix&lt;T&gt;</strong> can override this method
        /// based on information available to the derived class to implement the operation efficiently.</para>
        /// <para>The time needed to apply this method is proportional to
        /// <see cref="LinearOperator&lt;T&gt;.RowCount">RowCount</see> times
        /// <see cref="LinearOperator&lt;T&gt;.ColumnCount">ColumnCount</see>.</para>
        /// </remarks>
        /// <seealso cref="Acosh"/>
        /// <seealso cref="AcoshInPlace"/>
        /// <seealso cref="AcoshInto(Matrix&lt;T&gt;,Matrix&lt;T&gt;)"/>
        protected virtual Matrix<T> AcoshCore(Matrix<T> result)
        {
            return MapInto(Operations<T>.Acosh, result);
        }

        /// <summary>
        /// Returns the element-wise hyperbolic arc tangent of a matrix.
        /// </summary>
        /// <param name="matrix">The real matrix all of whose elements are to be inverse-hyperbolic-tangented.</param>
        /// <returns>The inverse-hyperbolic-tangented matrix.</returns>
        /// <exception cref="System.ArgumentNullException">
        /// <paramref name="matrix"/> is a null reference (<strong>Nothing</strong> in Visual Basic).
        /// </exception>
        /// <remarks>
        /// <para>The time needed to apply this method is proportional to
        /// <see cref="LinearOperator&lt;T&gt;.RowCount">RowCount</see> times
        /// <see cref="LinearOperator&lt;T&gt;.ColumnCount">ColumnCount</see>.</para>
        /// </remarks>
        /// <seealso cref="AtanhInPlace"/>
        /// <seealso cref="AtanhInto"/>
        public static Matrix<T> Atanh(Matrix<T> matrix)
        {
            return AtanhInto(matrix, null);
        }

        /// <summary>
        /// Computes the element-wise hyperbolic arc tangent.
        /// </summary>
        /// <returns>The inverse-hyperbolic-tangented matrix.</returns>
        /// <remarks>
        /// <para>The time needed to apply this method is proportional to
        /// <see cref="LinearOperator&lt;T&gt;.RowCount">RowCount</see> times
        /// <see cref="LinearOperator&lt;T&gt;.ColumnCount">ColumnCount</see>.</para>
        /// </remarks>
        /// <seealso cref="Atanh"/>
        /// <seealso cref="AtanhInto"/>
        public Matrix<T> AtanhInPlace()
        {
            return AtanhCore(this);
        }

        /// <summary>
        /// Computes the element-wise hyperbolic arc tangent.
        /// </summary>
        /// <param name="matrix">The real matrix all of whose elements are to be inverse-hyperbolic-tangented.</param>
        /// <param name="result">The matrix to which the result is to be written, or <strong>null</strong>.</param>
        /// <exception cref="System.ArgumentNullException">
        /// <paramref name="matrix"/> is a null reference (<strong>Nothing</strong> in Visual Basic).
        /// </exception>
        /// <exception cref="System.ArgumentException">
        /// <paramref name="matrix"/> or <paramref name="result"/> is not a valid modifiable vector
        /// of the correct dimension (unless <paramref name="result"/> is <strong>null</strong>).
        /// </exception>
        /// <returns>The inverse-hyperbolic-tangented matrix.</returns>
        /// <remarks>
        /// <para>The time needed to apply this method is proportional to
        /// <see cref="LinearOperator&lt;T&gt;.RowCount">RowCount</see> times
        /// <see cref="LinearOperator&lt;T&gt;.ColumnCount">ColumnCount</see>.</para>
        /// </remarks>
        /// <seealso cref="Atanh"/>
        /// <seealso cref="AtanhInPlace"/>
        public static Matrix<T> AtanhInto(Matrix<T> matrix, Matrix<T> result)
        {
            if (matrix == null) throw new ArgumentNullException("matrix");
            var i = PrepareResult(ref matrix, ref result);
            return matrix.AtanhCore(result);
        }

        /// <summary>
        /// Computes the element-wise hyperbolic arc tangent.
        /// </summary>
        /// <param name="result">The vector to which the result is to be written, or <strong>null</strong>.</param>
        /// <returns>The inverse-hyperbolic-tangented vector.</returns>
        /// <remarks>
        /// <para>This method is called by <strong>Atanh</strong>, <strong>AtanhInPlace</strong>, and <strong>AtanhInto</strong>
        /// after having set up the arguments.</para>
        /// <para>Classes derived from <strong>Matrix&lt;T&gt;</strong> can override this method
        /// based on information available to the derived class to implement the operation efficiently.</para>
        /// <para>The time needed to apply this method is proportional to
        /// <see cref="LinearOperator&lt;T&gt;.RowCount">RowCount</see> times
        /// <see cref="LinearOperator&lt;T&gt;.ColumnCount">ColumnCount</see>.</para>
        /// </remarks>
        /// <seealso cref="Atanh"/>
        /// <seealso cref="AtanhInPlace"/>
        /// <seealso cref="AtanhInto(Matrix&lt;T&gt;,Matrix&lt;T&gt;)"/>
        protected virtual Matrix<T> AtanhCore(Matrix<T> result)
        {
            return MapInto(Operations<T>.Atanh, result);
        }

        /// <summary>
        /// Presents the rows and columns of a matrix in the debugger.
        /// </summary>
        private class DebugView
        {
            private Matrix<T> matrix;

            public DebugView(Matrix<T> matrix)
            {
                this.matrix = matrix;
            }

            public RowCollection<T> Rows
            {
                get { return this.matrix.Rows; }
            }

            public ColumnCollection<T> Columns
            {
                get { return this.matrix.Columns; }
            }
        }

        /// <summary>
        /// A vector view of a strided range of elements in a column of a matrix.
        /// </summary>
        private sealed class ColumnView : Vector<T>
        {
            internal Matrix<T> matrix;
            internal int column;
            internal int start;
            internal int stride;

            internal ColumnView(Matrix<T> matrix, int column, int start, int end, int stride, Intent intent)
                : base(1 + (end - start) / stride)
            {
                this.matrix = matrix;
                this.column = column;
                this.start = start;
                this.stride = stride;
                if (intent == Intent.Copy) CloneData();
            }

            public override bool IsElementWritable(int index)
            {
                return this.matrix.IsElementWritable(this.start + index * this.stride, this.column);
            }

            public override bool TryEnsureWritable(int index)
            {
                return this.matrix.TryEnsureWritable(this.start + index * this.stride, this.column);
            }

            public override bool TryEnsureWritable(int startIndex, int endIndex)
            {
                return this.matrix.TryEnsureWritable(this.start + startIndex * this.stride, this.start + (endIndex - 1) * this.stride, this.column, this.column + 1);
            }

            public override T GetValue(int index)
            {
                return this.matrix[this.start + index * this.stride, this.column];
            }

            public override void SetValue(T value, int index)
            {
                this.matrix[this.start + index * this.stride, this.column] = value;
            }
        }

        /// <summary>
        /// A vector view of a strided range of elements in a row of a matrix.
        /// </summary>
        private sealed class RowView : Vector<T>
        {
            internal Matrix<T> matrix;
            internal int row;
            internal int start;
            internal int stride = 1;

            internal RowView(Matrix<T> matrix, int row, int start, int end, int stride, Intent intent)
                : base(1 + (end - start) / stride)
            {
                this.matrix = matrix;
                this.row = row;
                this.start = start;
                this.stride = stride;
                if (intent == Intent.Copy) CloneData();
            }

            public override bool IsElementWritable(int index)
            {
                return this.matrix.IsElementWritable(this.row, this.start + index * this.stride);
            }

            public override bool TryEnsureWritable(int index)
            {
                return this.matrix.TryEnsureWritable(this.row, this.start + index * this.stride);
            }

            public override bool TryEnsureWritable(int startIndex, int endIndex)
            {
                return this.matrix.TryEnsureWritable(this.row, this.row + 1, this.start + startIndex * this.stride, this.start + (endIndex - 1) * this.stride);
            }

            public override T GetValue(int index)
            {
                return this.matrix[this.row, this.start + index * this.stride];
            }

            public override void SetValue(T value, int index)
            {
                this.matrix[this.row, this.start + index * this.stride] = value;
            }
        }

        /// <summary>
        /// A vector view of a diagonal of a matrix. Positive offsets select diagonals
        /// above the main diagonal, negative offsets diagonals below it.
        /// </summary>
        private sealed class DiagonalView : Vector<T>
        {
            internal Matrix<T> matrix;
            internal int offset;

            public override bool IsElementWritable(int index)
            {
                if (offset > 0)
                    return this.matrix.IsElementWritable(index, offset + index);
                else
                    return this.matrix.IsElementWritable(index - offset, index);
            }

            public override bool TryEnsureWritable(int index)
            {
                if (offset > 0)
                    return this.matrix.TryEnsureWritable(index, offset + index);
                else
                    return this.matrix.TryEnsureWritable(index - offset, index);
            }

            public override bool TryEnsureWritable(int startIndex, int endIndex)
            {
                if (offset > 0)
                    return this.matrix.TryEnsureWritable(startIndex, endIndex, offset + startIndex, offset + endIndex);
                else
                    return this.matrix.TryEnsureWritable(startIndex - offset, endIndex - offset, startIndex, endIndex);
            }

            public override T GetValue(int index)
            {
                if (offset > 0)
                    return this.matrix[index, offset + index];
                else
                    return this.matrix[index - offset, index];
            }

            public override void SetValue(T value, int index)
            {
                if (offset >= 0)
                    this.matrix[index, offset + index] = value;
                else
                    this.matrix[index - offset, index] = value;
            }
        }
    }
}
