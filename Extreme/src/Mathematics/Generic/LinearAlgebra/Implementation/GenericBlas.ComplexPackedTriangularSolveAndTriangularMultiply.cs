/*
 * Complex routines of a generic BLAS: a packed triangular solve that overwrites a strided vector x
 * with inv(op(A))*x, and a triangular matrix multiply that overwrites B with alpha*op(A)*B or
 * alpha*B*op(A). Each method first checks its arguments in order. On the first bad one it passes
 * the routine name and that argument's code to XERBLA and returns without writing its output. It
 * then returns early on empty sizes and branches on transpose form and triangle, and for the
 * multiply also on side. Each branch runs its loops in a direction that leaves every element of x
 * or B still holding its input value when it is read. Both methods work in place, allocate nothing
 * and share no state.
 */
#region Using directives

using System;



using Extreme;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Implementation;
using Extreme.Mathematics.Optimization;
using Extreme.Mathematics.LinearAlgebra;
using Extreme.Mathematics.Algorithms;
using Extreme.Mathematics.SignalProcessing;

#endregion
namespace Extreme.Mathematics.Generic.LinearAlgebra.Implementation
{
	/// <summary>
	/// Implements a generic, but efficient, BLAS.
	/// </summary>
	public partial class GenericBlas<T> 
		: LinearAlgebraOperations<T, Complex<T>>
	{
        #region Packed AP operations

        ////////////////////////////////////////////////////////////////////////////////////////////////////
		/// <summary>
		/// Solves a packed triangular equation and places the result in x.
		/// </summary>
		/// <param name="uplo">Indicates whether the matrix is upper or lower triangular.</param>
		/// <param name="trans">Indicates whether the matrix, its transpose or its conjugate transpose is used.</param>
		/// <param name="diag">Indicates whether the matrix is unit triangular or not.</param>
		/// <param name="n">The order of the matrix.</param>
		/// <param name="ap">The triangular matrix in packed storage.</param>
		/// <param name="x">On input, the right-hand side. On output, the solution.</param>
		////////////////////////////////////////////////////////////////////////////////////////////////////
        public void PackedTriangularSolveInPlace(MatrixTriangle uplo, TransposeOperation trans,
            MatrixDiagonal diag, int n, Array1D<Complex<T>> ap, ArraySlice<Complex<T>> x)
        {
            // Index bookkeeping for column-major packed storage: kk holds the packed index of the
            // current column's diagonal or column end, k walks packed entries, and jx and ix are
            // zero-based array positions of x elements when the stride is not one.
            Complex<T> temp = Complex<T>.Zero;
            int i = 0;
            int info = 0;
            int k = 0;
            int kk = 0;
            int ix = 0;
            int j = 0;
            int jx = 0;
            int kx = 0;
            bool noconj = false;
            bool nounit = false;
            // Every access to x goes through the underlying array and its stride; the stride-one
            // branches index that array directly by j.
            var x_array1d = x.AsArray1D();
            var x_stride = x.Stride;

            //
            //     Test the input parameters.
            //
            info = 0;
            // The checks form an else-if chain, so info records only the first invalid argument.
            if ((uplo != MatrixTriangle.Upper) && (uplo != MatrixTriangle.Lower))
            {
                info = 1;
            }
            else if ((trans != TransposeOperation.None) && (trans != TransposeOperation.Transpose) &&
              (trans != TransposeOperation.ConjugateTranspose))
            {
                info = 2;
            }
            else if ((diag != MatrixDiagonal.UnitDiagonal) && (diag != MatrixDiagonal.NonUnitDiagonal))
            {
                info = 3;
            }
            else if (n < 0)
            {
                info = 4;
            }
            else if (x_stride == 0)
            {
                // A zero stride would map every logical element to the same slot, so it is
                // rejected with code 7.
                info = 7;
            }

            if (info != 0)
            {
                // After XERBLA the method returns before x is read or written.
                XERBLA("ZTPSV ", info);
                return;
            }

            //
            //     Quick return if possible.
            //
            if (n == 0)
            {
                // With n equal to zero there is nothing to solve, and x is left as it is.
                return;
            }

            // noconj is true only for plain transpose. For ConjugateTranspose it is false, and the
            // transposed branches then use conjugated products and diagonals. For None it is not
            // consulted.
            noconj = (trans == TransposeOperation.Transpose);
            nounit = (diag == MatrixDiagonal.NonUnitDiagonal);
            //
            //     Set up the start point in x if the increment is not unity. This
            //     will be  ( N - 1 )*x.Stride   too small for descending loops.
            //
            if (x_stride <= 0)
            {
                // A negative stride places logical element 0 at the far end. For n = 3 and stride
                // -2, kx = 1 - 2*(-2) = 5, so the zero-based start is 4 and the elements sit at 4,
                // 2, 0. kx is one-based, which is why each use subtracts one.
                kx = 1 - (n - 1) * x_stride;
            }
            else if (x_stride != 1)
            {
                // A positive non-unit stride starts at position 1, array index 0. With stride one
                // kx stays 0 and the stride-one loops do not use it.
                kx = 1;
            }

            // Without transpose the solve works by columns: once x[j] is final, its multiple of
            // column j of A is removed from the elements not yet solved.
            if (trans == TransposeOperation.None)
            {
                //
                //        Form  x := inv( A )*x.
                //
                if (uplo == MatrixTriangle.Upper)
                {
                    // Upper packed storage keeps column j as rows 0..j with the diagonal last, so
                    // the final packed entry is A[n-1,n-1]. For n = 3 the layout is A00 | A01 A11
                    // | A02 A12 A22 and kk starts at 5, where back substitution begins.
                    kk = n * (n + 1) / 2 - 1;
                    if (x_stride == 1)
                    {
                        for (j = n - 1; j >= 0; j--)
                        {
                            // A zero x[j] contributes nothing to the remaining rows, so the column
                            // update is skipped. Its division is skipped as well, so it stays zero
                            // even when the diagonal is zero.
                            if (!(Operations<Complex<T>>.Equals(x_array1d[j], Complex<T>.Zero)))
                            {
                                if (nounit)
                                {
                                    x_array1d[j] = Operations<Complex<T>>.Divide(x_array1d[j], ap[kk]);
                                }

                                temp = x_array1d[j];
                                // The above-diagonal entries of column j lie just before its
                                // diagonal, at kk-1 down to kk-j, walked in step with rows j-1
                                // down to 0.
                                k = kk - 1;
                                for (i = j - 1; i >= 0; i--)
                                {
                                    x_array1d[i] =
                                        Operations<Complex<T>>.Subtract(x_array1d[i],
                                                                        Operations<Complex<T>>.Multiply(temp, ap[k]));

                                    k = k - 1;
                                }
                            }
                            // Stepping back by the column length j+1 lands on the previous
                            // column's diagonal. For n = 3, kk goes 5, 2, 0.
                            kk = kk - (j + 1);
                        }
                    }
                    else
                    {
                        // jx is the zero-based position of logical element n-1, where back
                        // substitution starts. With stride 2 and n = 3 it is 1 + 4 - 1 = 4. With
                        // stride -2, kx = 5 gives 5 - 4 - 1 = 0, the element stored first.
                        jx = kx + (n - 1) * x_stride - 1;
                        for (j = n - 1; j >= 0; j--)
                        {
                            if (!(Operations<Complex<T>>.Equals(x_array1d[jx], Complex<T>.Zero)))
                            {
                                if (nounit)
                                {
                                    x_array1d[jx] =
                                        Operations<Complex<T>>.Divide(x_array1d[jx], ap[kk]);
                                }

                                temp = x_array1d[jx];
                                ix = jx;
                                // This covers the same packed range as the stride-one loop, with
                                // ix moving one logical element toward element 0 on each step.
                                for (k = kk - 1; k >= kk - j; k--)
                                {
                                    ix = ix - x_stride;
                                    x_array1d[ix] =
                                        Operations<Complex<T>>.Subtract(x_array1d[ix],
                                                                        Operations<Complex<T>>.Multiply(temp, ap[k]));
                                }
                            }
                            jx = jx - x_stride;
                            kk = kk - (j + 1);
                        }
                    }
                }
                else
                {

                    // Lower packed storage keeps column j as rows j..n-1 with the diagonal first.
                    // For n = 3 the layout is A00 A10 A20 | A11 A21 | A22, so the diagonals are at
                    // 0, 3, 5 and forward substitution starts at kk = 0.
                    kk = 0;
                    if (x_stride == 1)
                    {
                        for (j = 0; j < n; j++)
                        {
                            if (!(Operations<Complex<T>>.Equals(x_array1d[j], Complex<T>.Zero)))
                            {
                                if (nounit)
                                {
                                    x_array1d[j] = Operations<Complex<T>>.Divide(x_array1d[j], ap[kk]);
                                }

                                temp = x_array1d[j];
                                // The below-diagonal entries of column j follow its diagonal
                                // directly, so k starts at kk+1 and advances with rows j+1 to n-1.
                                k = kk + 1;
                                for (i = j + 1; i < n; i++)
                                {
                                    x_array1d[i] =
                                        Operations<Complex<T>>.Subtract(x_array1d[i],
                                                                        Operations<Complex<T>>.Multiply(temp, ap[k]));
                                    k = k + 1;
                                }
                            }
                            // Column j holds n-j entries, so this moves kk to the next diagonal, 0
                            // to 3 to 5 for n = 3.
                            kk = kk + (n - j);
                        }
                    }
                    else
                    {
                        // jx starts at the zero-based position of logical element 0 and moves
                        // forward by the stride.
                        jx = kx - 1;
                        for (j = 0; j < n; j++)
                        {
                            if (!(Operations<Complex<T>>.Equals(x_array1d[jx], Complex<T>.Zero)))
                            {
                                if (nounit)
                                {
                                    x_array1d[jx] =
                                        Operations<Complex<T>>.Divide(x_array1d[jx], ap[kk]);
                                }

                                temp = x_array1d[jx];
                                ix = jx;
                                // This covers the n-j-1 packed entries after the diagonal,
                                // matching rows j+1..n-1 that ix reaches by stepping forward.
                                for (k = kk + 1; k < kk + n - j; k++)
                                {
                                    ix = ix + x_stride;
                                    x_array1d[ix] =
                                        Operations<Complex<T>>.Subtract(x_array1d[ix],
                                                                        Operations<Complex<T>>.Multiply(temp, ap[k]));
                                }
                            }
                            jx = jx + x_stride;
                            kk = kk + (n - j);
                        }
                    }
                }
            }
            else
            {
                //
                //        Form  x := inv( A**T )*x  or  x := inv( A**H )*x.
                //
                if (uplo == MatrixTriangle.Upper)
                {
                    // For the transposed forms the solve is row-oriented on op(A). Each x[j] is
                    // its right-hand side minus a dot product of column j of A with already solved
                    // elements, then divided by the diagonal. Upper A makes op(A) lower, so the
                    // solve runs forward with kk at the start of column j.
                    kk = 0;
                    if (x_stride == 1)
                    {
                        for (j = 0; j < n; j++)
                        {
                            temp = x_array1d[j];
                            k = kk;
                            // Plain transpose uses the stored entries as they are. The other
                            // branch handles the conjugate transpose with ConjugateMultiply and a
                            // conjugated diagonal.
                            if (noconj)
                            {
                                for (i = 0; i < j; i++)
                                {
                                    temp =
                                        Operations<Complex<T>>.Subtract(temp,
                                                                        Operations<Complex<T>>.Multiply(ap[k], x_array1d[i]));
                                    k = k + 1;
                                }
                                if (nounit)
                                {
                                    // Column j starts at kk and holds j+1 entries, so its diagonal
                                    // is at kk+j. For n = 3, kk is 0, 1, 3 and the diagonals are
                                    // 0, 2, 5.
                                    temp =
                                        Operations<Complex<T>>.Divide(temp, ap[kk + j]);
                                }
                            }
                            else
                            {
                                for (i = 0; i < j; i++)
                                {
                                    temp =
                                        Operations<Complex<T>>.Subtract(temp,
                                                                        Operations<Complex<T>>.ConjugateMultiply(ap[k], x_array1d[i]));

                                    k = k + 1;
                                }
                                if (nounit)
                                {
                                    temp =
                                        Operations<Complex<T>>.Divide(temp,
                                                                      Complex<T>.Conjugate(ap[kk + j]));
                                }
                            }
                            // x[j] is written only after the loop has read x[0..j-1], which are
                            // already final.
                            x_array1d[j] = temp;
                            kk = kk + (j + 1);
                        }
                    }
                    else
                    {
                        jx = kx - 1;
                        for (j = 0; j < n; j++)
                        {
                            temp = x_array1d[jx];
                            // ix restarts at logical element 0 for each j because the dot product
                            // runs over rows 0..j-1.
                            ix = kx - 1;
                            if (noconj)
                            {
                                for (k = kk; k < kk + j; k++)
                                {
                                    temp =
                                        Operations<Complex<T>>.Subtract(temp,
                                                                        Operations<Complex<T>>.Multiply(ap[k], x_array1d[ix]));

                                    ix = ix + x_stride;
                                }
                                if (nounit)
                                {
                                    temp =
                                        Operations<Complex<T>>.Divide(temp, ap[kk + j]);
                                }
                            }
                            else
                            {
                                for (k = kk; k < kk + j; k++)
                                {
                                    temp =
                                        Operations<Complex<T>>.Subtract(temp,
                                                                        Operations<Complex<T>>.ConjugateMultiply(ap[k], x_array1d[ix]));

                                    ix = ix + x_stride;
                                }
                                if (nounit)
                                {
                                    temp =
                                        Operations<Complex<T>>.Divide(temp,
                                                                      Complex<T>.Conjugate(ap[kk + j]));
                                }
                            }
                            x_array1d[jx] = temp;
                            jx = jx + x_stride;
                            kk = kk + (j + 1);
                        }
                    }
                }
                else
                {
                    // Lower A makes op(A) upper, so the solve runs backward. Here kk marks the
                    // last stored entry of column j, which is row n-1, and starts at the end of
                    // the packed array.
                    kk = n * (n + 1) / 2 - 1;
                    if (x_stride == 1)
                    {
                        for (j = n - 1; j >= 0; j--)
                        {
                            temp = x_array1d[j];
                            k = kk;
                            if (noconj)
                            {
                                // Rows n-1 down to j+1 are paired with packed entries kk down to
                                // kk-n+j+2, and all of those x elements are already solved.
                                for (i = n - 1; i >= j + 1; i--)
                                {
                                    temp =
                                        Operations<Complex<T>>.Subtract(temp,
                                                                        Operations<Complex<T>>.Multiply(ap[k], x_array1d[i]));
                                    k = k - 1;
                                }
                                if (nounit)
                                {
                                    // Column j ends at kk and holds n-j entries, so its diagonal,
                                    // the first of them, is at kk-n+j+1. For n = 3 and j = 1, kk =
                                    // 4 gives index 3.
                                    temp =
                                        Operations<Complex<T>>.Divide(temp, ap[kk - n + j + 1]);
                                }
                            }
                            else
                            {
                                for (i = n - 1; i >= j + 1; i--)
                                {
                                    temp =
                                        Operations<Complex<T>>.Subtract(temp,
                                                                        Operations<Complex<T>>.ConjugateMultiply(ap[k], x_array1d[i]));

                                    k = k - 1;
                                }
                                if (nounit)
                                {
                                    temp =
                                        Operations<Complex<T>>.Divide(temp,
                                                                      Complex<T>.Conjugate(ap[kk - n + j + 1]));
                                }
                            }

                            x_array1d[j] = temp;
                            // Subtracting the column length moves kk to the last entry of column
                            // j-1. For n = 3 it goes 5, 4, 2.
                            kk = kk - (n - j);
                        }
                    }
                    else
                    {
                        // kx moves to the one-based position of logical element n-1, because both
                        // the outer loop and each dot product start there and step backward. With
                        // stride -2 and n = 3, it goes from 5 to 1.
                        kx += (n - 1) * x_stride;
                        jx = kx - 1;
                        for (j = n - 1; j >= 0; j--)
                        {
                            temp = x_array1d[jx];
                            ix = kx - 1;
                            if (noconj)
                            {
                                // This covers n-j-1 packed entries, kk down to kk-n+j+2, while ix
                                // steps backward from element n-1.
                                for (k = kk; k >= (kk - (n - (j + 1))) + 1; k--)
                                {
                                    temp =
                                        Operations<Complex<T>>.Subtract(temp,
                                                                        Operations<Complex<T>>.Multiply(ap[k], x_array1d[ix]));
                                    ix = ix - x_stride;
                                }
                                if (nounit)
                                {
                                    temp =
                                        Operations<Complex<T>>.Divide(temp, ap[kk - n + j + 1]);
                                }
                            }
                            else
                            {
                                for (k = kk; k >= (kk - (n - (j + 1))) + 1; k--)
                                {
                                    temp =
                                        Operations<Complex<T>>.Subtract(temp,
                                                                        Operations<Complex<T>>.ConjugateMultiply(ap[k], x_array1d[ix]));

                                    ix = ix - x_stride;
                                }
                                if (nounit)
                                {
                                    temp =
                                        Operations<Complex<T>>.Divide(temp,
                                                                      Complex<T>.Conjugate(ap[kk - n + j + 1]));
                                }
                            }
                            x_array1d[jx] = temp;
                            jx = jx - x_stride;
                            kk = kk - (n - j);
                        }
                    }
                }
            }
        }
        #endregion
        #region BLAS Level 3 Operations


        #region ZTRMM

        /// <summary>
        /// Performs one of the matrix-matrix operations of the form
        /// <c>B := alpha*op( A )*B</c> or <c>B := alpha*B*op( A )</c>,
        /// where alpha is a scalar, B is an m by n matrix, A is a unit or non-unit, upper or lower triangular matrix.
        /// </summary>
        /// <param name="side">Indicates whether the matrix A is on the left or right of B.</param>
        /// <param name="uplo">Indicates whether A is upper or lower triangular.</param>
        /// <param name="transa">Indicates the form of op( A ) to be used in the matrix multiplication, as follows: 
        /// TransposeOperation.None: op(A) = A.
        /// TransposeOperation.Transpose: op(A) = A'.
        /// TransposeOperation.ConjugateTranspose: op(A) = conjg( A' )</param>
        /// <param name="diag">Indicates whether A is unit triangular or not.</param>
        /// <param name="m">Specifies the number of rows in B.</param>
        /// <param name="n">Specifies the number of columns in B.</param>
        /// <param name="alpha">Specifies the scalar alpha.</param>
        /// <param name="a">The matrix or array A.</param>
        /// <param name="b">The matrix or array B.</param>
        public override void TriangularMultiplyInPlace(
            MatrixOperationSide side, MatrixTriangle uplo, TransposeOperation transa,
            MatrixDiagonal diag, int m, int n, Complex<T> alpha, Array2D<Complex<T>> a, Array2D<Complex<T>> b)
        {
            Complex<T> temp = Complex<T>.Zero;
            int i = 0;
            int j = 0;
            int info = 0;
            int k = 0;
            int nrowa = 0;
            bool lside = false;
            bool noconj = false;
            bool nounit = false;
            bool upper = false;


            //  Test the input parameters.
            //
            lside = (side == MatrixOperationSide.Left);
            if (lside)
            {
                // nrowa is the order of A: m when A multiplies from the left and n from the right.
                // It sets the smallest leading dimension A may have.
                nrowa = m;
            }
            else
            {
                nrowa = n;
            }
            // noconj is true only for plain transpose. It tells the transposed branches whether to
            // use Multiply and Dot or their conjugating counterparts.
            noconj = transa == TransposeOperation.Transpose;
            nounit = diag == MatrixDiagonal.NonUnitDiagonal;
            upper = uplo == MatrixTriangle.Upper;

            info = 0;
            // The checks form an else-if chain, so only the first failure is recorded. Codes 9 and
            // 11 refer to the leading dimensions of A and B.
            if ((!lside) && (side != MatrixOperationSide.Right))
            {
                info = 1;
            }
            else if ((!upper) && (uplo != MatrixTriangle.Lower))
            {
                info = 2;
            }
            else if ((transa != TransposeOperation.None) && (transa != TransposeOperation.Transpose) &&
                     (transa != TransposeOperation.ConjugateTranspose))
            {
                info = 3;
            }
            else if ((diag != MatrixDiagonal.UnitDiagonal) && (diag != MatrixDiagonal.NonUnitDiagonal))
            {
                info = 4;
            }
            else if (m < 0)
            {
                info = 5;
            }
            else if (n < 0)
            {
                info = 6;
            }
            else if (a.LeadingDimension < Math.Max(1, nrowa))
            {
                // A's leading dimension must be at least max(1, nrowa), and B's at least max(1,
                // m).
                info = 9;
            }
            else if (b.LeadingDimension < Math.Max(1, m))
            {
                info = 11;
            }
            if (info != 0)
            {
                // After XERBLA the method returns with B unchanged.
                XERBLA("ZTRMM ", info);
                return;
            }

            //
            //     Quick return if possible.
            //
            if ((m == 0) || (n == 0))
            {
                // An empty B needs no work, and A is not read.
                return;
            }
            //
            //     And when  alpha.eq.zero.
            //
            if (Operations<Complex<T>>.Equals(alpha, Complex<T>.Zero))
            {
                // With alpha equal to zero the product is zero whatever A holds, so each column of
                // B is scaled by zero and A is never read.
                for (j = 0; j < n; j++)
                {
                    Array1D<Complex<T>> B_j = b.Column(j);
                    BlasKernels<Complex<T>>.Scale(m, Complex<T>.Zero, B_j);
                }
                return;
            }
            //
            //     Start the operations.
            //
            if (lside)
            {
                if (transa == TransposeOperation.None)
                {
                    //
                    //           Form  B := alpha*A*B.
                    //
                    if (upper)
                    {
                        // B := alpha*A*B is formed one column of B at a time. Row i of the result
                        // needs rows i and below. Running k upward keeps B_j[k] unmodified when it
                        // is read, because each earlier step changed only rows up to its own k.
                        for (j = 0; j < n; j++)
                        {
                            Array1D<Complex<T>> B_j = b.Column(j);
                            for (k = 0; k < m; k++)
                            {
                                Array1D<Complex<T>> A_k = a.Column(k);
                                // A zero B entry adds nothing to the result, so its step is
                                // skipped.
                                if (!(Operations<Complex<T>>.Equals(B_j[k], Complex<T>.Zero)))
                                {
                                    temp =
                                        Operations<Complex<T>>.Multiply(alpha, B_j[k]);
                                    // This adds temp times the above-diagonal part of column k of
                                    // A into rows 0..k-1 of column j, before row k itself is
                                    // overwritten.
                                    BlasKernels<T>.AddScaled(k, B_j, temp, A_k);
                                    if (nounit)
                                    {
                                        temp =
                                            Operations<Complex<T>>.Multiply(temp, a[k, k]);
                                    }

                                    // Row k receives its diagonal term. For a unit diagonal it is
                                    // just alpha*B[k,j], and the stored diagonal of A is never
                                    // read.
                                    B_j[k] = temp;
                                }
                            }
                        }
                    }
                    else
                    {
                        for (j = 0; j < n; j++)
                        {
                            Array1D<Complex<T>> B_j = b.Column(j);
                            // For lower A, row i needs rows i and above, so k runs downward. Step
                            // k changes only rows k..m-1, leaving every row above k unmodified.
                            for (k = m - 1; k >= 0; k--)
                            {
                                Array1D<Complex<T>> A_k = a.Column(k);
                                if (!(Operations<Complex<T>>.Equals(B_j[k], Complex<T>.Zero)))
                                {
                                    temp =
                                        Operations<Complex<T>>.Multiply(alpha, B_j[k]);
                                    B_j[k] = temp;
                                    if (nounit)
                                    {
                                        B_j[k] = Operations<Complex<T>>.Multiply(B_j[k], a[k, k]);
                                    }

                                    // Rows k+1..m-1 receive the below-diagonal part of column k
                                    // scaled by temp, which still holds alpha*B[k,j] without the
                                    // diagonal factor.
                                    BlasKernels<T>.AddScaled(m - k - 1, B_j.From(k + 1), temp, A_k.From(k + 1));
                                }
                            }
                        }
                    }
                }
                else
                {
                    //           Form  B := alpha*A**T*B   or   B := alpha*A**H*B.
                    //
                    if (upper)
                    {
                        for (j = 0; j < n; j++)
                        {
                            Array1D<Complex<T>> B_j = b.Column(j);
                            // Here op(A) is lower, so row i of the result needs rows 0..i of B.
                            // Running i downward leaves those rows unmodified until row i itself
                            // is written.
                            for (i = m - 1; i >= 0; i--)
                            {
                                Array1D<Complex<T>> A_i = a.Column(i);
                                temp = B_j[i];
                                if (noconj)
                                {
                                    if (nounit)
                                    {
                                        temp = Operations<Complex<T>>.Multiply(temp, a[i, i]);
                                    }

                                    // The dot product covers the first i entries of column i of A
                                    // and of B_j, which are the off-diagonal terms A[k,i]*B[k,j]
                                    // for k < i.
                                    temp = Operations<Complex<T>>.Add(temp,
                                                                      BlasKernels<T>.Dot(i, A_i, B_j));
                                    k = i;
                                }
                                else
                                {
                                    if (nounit)
                                    {
                                        // For the conjugate transpose the diagonal goes through
                                        // ConjugateMultiply, and the off-diagonal sum uses
                                        // ConjugateDot in place of Dot.
                                        temp = Operations<Complex<T>>.ConjugateMultiply(a[i, i], temp);
                                    }

                                    temp = Operations<Complex<T>>.Add(temp,
                                                                      BlasKernels<T>.ConjugateDot(i, A_i, B_j));
                                    k = i;
                                }
                                // alpha is applied once, after the full row sum has been formed.
                                B_j[i] = Operations<Complex<T>>.Multiply(alpha, temp);
                            }
                        }
                    }
                    else
                    {
                        for (j = 0; j < n; j++)
                        {
                            Array1D<Complex<T>> B_j = b.Column(j);
                            // Here op(A) is upper, so row i needs rows i..m-1. Running i upward
                            // leaves those rows unmodified when they are read.
                            for (i = 0; i < m; i++)
                            {
                                Array1D<Complex<T>> A_i = a.Column(i);
                                temp = B_j[i];
                                if (noconj)
                                {
                                    if (nounit)
                                    {
                                        temp = Operations<Complex<T>>.Multiply(temp, a[i, i]);
                                    }

                                    // The dot product covers rows i+1..m-1 of column i of A and of
                                    // B_j, none of which has been overwritten yet.
                                    temp = Operations<Complex<T>>.Add(temp,
                                                                      BlasKernels<T>.Dot(m - i - 1, A_i.From(i + 1), B_j.From(i + 1)));
                                    k = m;
                                }
                                else
                                {
                                    if (nounit)
                                    {
                                        temp = Operations<Complex<T>>.ConjugateMultiply(a[i, i], temp);
                                    }

                                    temp = Operations<Complex<T>>.Add(temp,
                                                                      BlasKernels<T>.ConjugateDot(m - i - 1, A_i.From(i + 1), B_j.From(i + 1)));
                                    k = m;
                                }
                                B_j[i] = Operations<Complex<T>>.Multiply(alpha, temp);
                            }
                        }
                    }
                }
            }
            else
            {
                if (transa == TransposeOperation.None)
                {
                    //
                    //           Form  B := alpha*B*A.
                    //
                    if (upper)
                    {
                        // For B := alpha*B*A with upper A, column j of the result needs columns
                        // 0..j of B. Running j downward keeps the columns left of j unmodified.
                        for (j = n - 1; j >= 0; j--)
                        {
                            Array1D<Complex<T>> B_j = b.Column(j);
                            Array1D<Complex<T>> A_j = a.Column(j);

                            // B_j is scaled first, by alpha times the diagonal or by alpha alone
                            // for a unit diagonal. The off-diagonal contributions from other
                            // columns are added afterwards.
                            temp = alpha;
                            if (nounit)
                            {
                                temp = Operations<Complex<T>>.Multiply(temp, a[j, j]);
                            }

                            BlasKernels<T>.Scale(m, temp, B_j);
                            // The bound (j+1)-1 equals j, so i covers columns 0..j-1, the rows of
                            // column j of A above the diagonal.
                            for (i = 0; i < ((j + 1) - 1); i++)
                            {
                                Array1D<Complex<T>> B_i = b.Column(i);
                                // A zero entry of A adds nothing, so the column addition is
                                // skipped.
                                if (!(Operations<Complex<T>>.Equals(A_j[i], Complex<T>.Zero)))
                                {
                                    temp = Operations<Complex<T>>.Multiply(alpha, A_j[i]);
                                    BlasKernels<T>.AddScaled(m, B_j, temp, B_i);
                                }
                            }
                        }
                    }
                    else
                    {
                        // For lower A, column j needs columns j..n-1, so j runs upward and the
                        // columns to its right are still unmodified.
                        for (j = 0; j < n; j++)
                        {
                            Array1D<Complex<T>> B_j = b.Column(j);
                            Array1D<Complex<T>> A_j = a.Column(j);
                            temp = alpha;
                            if (nounit)
                            {
                                temp = Operations<Complex<T>>.Multiply(temp, a[j, j]);
                            }

                            BlasKernels<T>.Scale(m, temp, B_j);
                            for (i = j + 1; i < n; i++)
                            {
                                Array1D<Complex<T>> B_i = b.Column(i);
                                if (!(Operations<Complex<T>>.Equals(A_j[i], Complex<T>.Zero)))
                                {
                                    temp = Operations<Complex<T>>.Multiply(alpha, A_j[i]);
                                    BlasKernels<T>.AddScaled(m, B_j, temp, B_i);
                                }
                            }
                        }
                    }
                }
                else
                {
                    //
                    //           Form  B := alpha*B*A**T   or   B := alpha*B*A**H.
                    //
                    if (upper)
                    {
                        // For B := alpha*B*op(A) with upper A, column k of B feeds result columns
                        // 0..k. Running k upward, column k is still unmodified when read, because
                        // earlier steps changed only columns below k. It is added into each column
                        // j < k, and then scaled by its own diagonal factor last.
                        for (k = 0; k < n; k++)
                        {
                            Array1D<Complex<T>> A_k = a.Column(k);
                            Array1D<Complex<T>> B_k = b.Column(k);
                            for (j = 0; j < k; j++)
                            {
                                Array1D<Complex<T>> B_j = b.Column(j);
                                if (!(Operations<Complex<T>>.Equals(A_k[j], Complex<T>.Zero)))
                                {
                                    if (noconj)
                                    {
                                        temp = Operations<Complex<T>>.Multiply(alpha, A_k[j]);
                                    }
                                    else
                                    {
                                        // The conjugate transpose uses ConjugateMultiply in place
                                        // of Multiply, with the entry of A as its first argument.
                                        temp = Operations<Complex<T>>.ConjugateMultiply(A_k[j], alpha);
                                    }

                                    BlasKernels<T>.AddScaled(m, B_j, temp, B_k);
                                }
                            }
                            // The diagonal factor is alpha, multiplied by A[k,k], or by the
                            // conjugated form of A[k,k], when the diagonal is not unit.
                            temp = alpha;
                            if (nounit)
                            {
                                if (noconj)
                                {
                                    temp = Operations<Complex<T>>.Multiply(temp, a[k, k]);
                                }
                                else
                                {
                                    temp = Operations<Complex<T>>.ConjugateMultiply(a[k, k], temp);
                                }
                            }

                            // Scaling by exactly one would leave B_k unchanged, so it is skipped.
                            // This happens, for example, with alpha one and a unit diagonal.
                            if (!(Operations<Complex<T>>.Equals(temp, Complex<T>.One)))
                            {
                                BlasKernels<T>.Scale(m, temp, B_k);
                            }
                        }
                    }
                    else
                    {
                        // For lower A, column k feeds result columns k..n-1. So k runs downward,
                        // adding column k into the columns to its right before column k is scaled.
                        for (k = n - 1; k >= 0; k--)
                        {
                            Array1D<Complex<T>> A_k = a.Column(k);
                            Array1D<Complex<T>> B_k = b.Column(k);
                            for (j = (k + 1); j < n; j++)
                            {
                                Array1D<Complex<T>> B_j = b.Column(j);
                                if (!(Operations<Complex<T>>.Equals(A_k[j], Complex<T>.Zero)))
                                {
                                    if (noconj)
                                    {
                                        temp = Operations<Complex<T>>.Multiply(alpha, A_k[j]);
                                    }
                                    else
                                    {
                                        temp = Operations<Complex<T>>.ConjugateMultiply(A_k[j], alpha);
                                    }

                                    BlasKernels<T>.AddScaled(m, B_j, temp, B_k);
                                }
                            }
                            temp = alpha;
                            if (nounit)
                            {
                                if (noconj)
                                {
                                    temp = Operations<Complex<T>>.Multiply(temp, a[k, k]);
                                }
                                else
                                {
                                    temp = Operations<Complex<T>>.ConjugateMultiply(a[k, k], temp);
                                }
                            }

                            // As in the upper branch, a factor of exactly one needs no scaling
                            // pass.
                            if (!(Operations<Complex<T>>.Equals(temp, Complex<T>.One)))
                            {
                                BlasKernels<T>.Scale(m, temp, B_k);
                            }
                        }
                    }
                }
            }
        }


        #endregion



        #endregion



    }
}
