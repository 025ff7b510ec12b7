/*
 * Implements two complex triangular kernels of the generic BLAS layer. The first is an in-place
 * product of a triangular matrix, its transpose or its conjugate transpose with a strided vector.
 * The second is an in-place solve of a triangular system against a matrix right-hand side, taken
 * from the left or the right and scaled by alpha. Both methods check their enumeration and size
 * arguments in a fixed order, report the first failure through XERBLA with an argument-position
 * code, and then return early for empty sizes. The work is split into one branch per combination
 * of side, triangle, transpose and stride, and each branch picks a loop direction so that every
 * value it reads is either still an input or already final. Index arithmetic follows the one-based
 * Fortran routines, with one subtracted wherever a position becomes an array index.
 */
using System;
using System.Linq;
using Extreme.Mathematics;
using Extreme.Mathematics.LinearAlgebra;
using Extreme.Collections;
using Extreme.Mathematics.Implementation;
#pragma warning disable 1591

namespace Extreme.Mathematics.Generic.LinearAlgebra.Implementation
{
    public partial class GenericBlas<T> : LinearAlgebraOperations<T, Complex<T>>
    {
        // from ZTRMV.f from LAPACK
        public override void TriangularMultiplyInPlace(
            MatrixTriangle uplo,
            TransposeOperation trans,
            MatrixDiagonal diag,
            int n,
            Array2D<Complex<T>> a,
            ArraySlice<Complex<T>> x)
        {
            // Holds the current multiplier or running sum; every branch assigns it before reading
            // it, so the default value is never used.
            Complex<T> temp = default(Complex<T>);

            int i = 0;
            int info = 0;
            int ix = 0;
            int j = 0;
            int jx = 0;
            // One-based start position of the first logical element of x for the strided branches;
            // it stays 0 when incx is 1, and no unit-stride branch reads it.
            int kx = 0;
            // True when the stored diagonal of A must be applied; when false every diagonal entry
            // is taken as one and a[j, j] is never read.
            bool nounit = false;
            // True only for plain transposition, so ConjugateTranspose leaves it false and the
            // transposed branches take the conjugating path.
            bool noconj = false;

            // The leading dimension is taken from the storage of a itself and is used only in the
            // range check below.
            int lda = a.LeadingDimension;

            // The strided loops index this one-dimensional view directly with the slice's stride,
            // while the unit-stride kernel calls receive the slice x itself.
            Array1D<Complex<T>> array = x.AsArray1D();
            int incx = x.Stride;

            // Test the input parameters.

            info = 0;
            Array1D<Complex<T>> column;

            // Checks run in argument order and the first failure wins; the codes are argument
            // positions of the Fortran routine, which is why lda reports 6 and incx reports 8
            // although this method takes neither as a parameter.
            if (!((uplo == MatrixTriangle.Upper) || (uplo == MatrixTriangle.Lower)))
                info = 1;
            else if (!((trans == TransposeOperation.None) ||
                       (trans == TransposeOperation.Transpose) ||
                       (trans == TransposeOperation.ConjugateTranspose)))
                info = 2;
            else if (!((diag == MatrixDiagonal.UnitDiagonal) ||
                       (diag == MatrixDiagonal.NonUnitDiagonal)))
                info = 3;
            else if (!(n >= 0))
                info = 4;
            else if (!(lda >= Math.Max(1, n)))
                info = 6;
            else if (!(incx != 0))
                info = 8;

            // On an invalid argument the error goes to XERBLA and x is left untouched; the n == 0
            // quick return comes only after validation, so bad arguments are still reported for an
            // empty vector.
            if (info != 0)
            {
                XERBLA("ZTRMV ", info);
                return;
            }

            // Quick return if possible.

            if ((n == 0))
                return;


            noconj = (trans == TransposeOperation.Transpose);
            nounit = (diag == MatrixDiagonal.NonUnitDiagonal);

            //Set up the start point in X if the increment is not unity. This
            //will be  ( N - 1 )*INCX  too small for descending loops.

            if ((incx <= 0))
            {
                // For a negative stride the first logical element sits at the far end of the
                // storage: with n = 4 and incx = -2, kx = 1 - 3 * (-2) = 7, so x[0] is array index
                // 6, x[1] is index 4 and x[3] is index 0.
                kx = 1 - (n - 1) * incx;
            }
            else if ((incx != 1))
            {
                // A positive non-unit stride starts at one-based position 1, which is array index
                // 0.
                kx = 1;
            }
            //Start the operations. In this version the elements of A are
            //accessed sequentially with one pass through A.

            if ((trans == TransposeOperation.None))
            {
                //Form  x := A*x.

                if ((uplo == MatrixTriangle.Upper))
                {
                    // Row i of the result needs x[j] only for j >= i, so columns are visited left
                    // to right: step j changes only the entries above j, which leaves x[j] still
                    // holding its input value when it is read.
                    if ((incx == 1))
                    {
                        for (j = 0; j < n; j++)
                        {
                            column = a.Column(j);
                            // A zero x[j] adds nothing to the entries above and stays zero after
                            // the diagonal scaling, so the whole column is skipped.
                            if (!(array[j] == Complex<T>.Zero))
                            {
                                temp = array[j];
                                // Adds temp times the first j entries of column j to the first j
                                // entries of x, the same update the strided branch performs
                                // element by element.
                                BlasKernels<T>.AddScaled(j, x, temp, column);
                                if (nounit) array[j] = Complex<T>.Multiply(array[j], a[j, j]);
                            }
                        }

                    }
                    else
                    {

                        // jx and ix are zero-based array positions, hence the subtraction from the
                        // one-based kx; jx tracks x[j] and ix restarts at x[0] for every column.
                        jx = kx - 1;
                        for (j = 0; j < n; j++)
                        {
                            column = a.Column(j);
                            if (!(array[jx] == Complex<T>.Zero))
                            {

                                temp = array[jx];
                                ix = kx - 1;

                                // The loop stops before i = j because the diagonal is applied
                                // separately, and ix advances by incx in step with i.
                                for (i = 0; i < j; i++)
                                {
                                    array[ix] = Complex<T>.Add(array[ix], Complex<T>.Multiply(temp, column[i]));
                                    ix = ix + incx;
                                }

                                if (nounit) array[jx] = Complex<T>.Multiply(array[jx], a[j, j]);

                            }
                            jx = jx + incx;
                        }
                    }
                }
                else
                {
                    // For a lower triangle, step j changes only the entries below j, so columns
                    // run right to left and each x[j] is read before any update reaches it.
                    if ((incx == 1))
                    {
                        for (j = n - 1; j >= 0; j--)
                        {
                            column = a.Column(j);
                            if (!(array[j] == Complex<T>.Zero))
                            {
                                temp = array[j];
                                for (i = n - 1; i >= (j + 1); i--)
                                {
                                    array[i] = Complex<T>.Add(array[i], Complex<T>.Multiply(temp, column[i]));
                                }

                                if (nounit) array[j] = Complex<T>.Multiply(array[j], a[j, j]);
                            }
                        }

                    }
                    else
                    {

                        // Moves kx to the last logical element before walking backward: with n = 3
                        // and incx = 2, kx becomes 1 + 2 * 2 = 5 and jx starts at index 4; with
                        // incx = -2 the same formula takes kx from 5 back to 1, which is index 0.
                        kx = kx + (n - 1) * incx;
                        jx = kx - 1;
                        for (j = n - 1; j>=0; j--)
                        {
                            column = a.Column(j);
                            if (!(array[jx] == Complex<T>.Zero))
                            {

                                temp = array[jx];
                                ix = kx - 1;

                                // ix restarts at the last logical element for every column and
                                // steps back by incx, so it visits x[n - 1] down to x[j + 1] in
                                // step with i.
                                for (i = n - 1; i >= (j + 1); i--)
                                {
                                    array[ix] = Complex<T>.Add(array[ix], Complex<T>.Multiply(temp, column[i]));
                                    ix = ix - incx;
                                }
                                if (nounit) array[jx] = Complex<T>.Multiply(array[jx], a[j, j]);
                            }
                            jx = jx - incx;
                        }
                    }
                }
            }
            else
            {
                //Form  x := A'*x  or  x := conjg( A' )*x.

                if ((uplo == MatrixTriangle.Upper))
                {
                    // Result entry j combines column j of A with x[0..j], so entries are finished
                    // from the bottom up: x[j] is overwritten only after the entries above it,
                    // which still hold input values, have been read.
                    if ((incx == 1))
                    {
                        for (j = n - 1; j >= 0; j--)
                        {
                            column = a.Column(j);
                            temp = array[j];
                            // The diagonal term goes into temp first and the off-diagonal terms
                            // are then accumulated from i = j - 1 down to 0; the conjugating path
                            // passes the matrix entry as the first argument of ConjugateMultiply.
                            if (noconj)
                            {
                                if (nounit) temp = Complex<T>.Multiply(temp, a[j, j]);
                                for (i = j - 1; i >= 0; i--)
                                {
                                    temp = Complex<T>.Add(temp, Complex<T>.Multiply(column[i], array[i]));
                                }
                            }
                            else
                            {
                                if (nounit) temp = Complex<T>.ConjugateMultiply(a[j, j], temp);
                                for (i = j - 1; i >= 0; i--)
                                {
                                    temp = Complex<T>.Add(temp, Complex<T>.ConjugateMultiply(column[i], array[i]));
                                }

                            }
                            array[j] = temp;
                        }

                    }
                    else
                    {
                        // jx starts at the last logical element for either sign of the stride:
                        // with n = 3 and incx = -2, kx is 5 and jx = 5 + 2 * (-2) - 1 = 0.
                        jx = kx + (n - 1) * incx - 1;
                        for (j = n - 1; j >= 0; j--)
                        {
                            column = a.Column(j);
                            temp = array[jx];
                            // ix starts at x[j] and is stepped back by incx before each read, so
                            // the first value read is x[j - 1].
                            ix = jx;
                            if (noconj)
                            {
                                if (nounit) temp = Complex<T>.Multiply(temp, a[j, j]);
                                for (i = j - 1; i>= 0; i--)
                                {
                                    ix = ix - incx;
                                    temp = Complex<T>.Add(temp, Complex<T>.Multiply(column[i], array[ix]));
                                }


                            }
                            else
                            {
                                if (nounit) temp = Complex<T>.ConjugateMultiply(a[j, j], temp);
                                for (i = j - 1; i >= 0; i--)
                                {
                                    ix = ix - incx;
                                    temp = Complex<T>.Add(temp, Complex<T>.ConjugateMultiply(column[i], array[ix]));
                                }


                            }
                            array[jx] = temp;
                            // jx moves back one logical element, which for a negative stride means
                            // a higher array index.
                            jx = jx - incx;
                        }
                    }
                }
                else
                {
                    // For a lower triangle, entry j depends on x[j..n-1], so entries are finished
                    // from the top down and later entries are read before they change.
                    if ((incx == 1))
                    {
                        for (j = 0; j < n; j++)
                        {
                            column = a.Column(j);
                            temp = array[j];
                            if (noconj)
                            {
                                if (nounit) temp = Complex<T>.Multiply(temp, a[j, j]);
                                // The dot product covers the n - j - 1 entries below the diagonal,
                                // with column j and x both starting at position j + 1; when j is n
                                // - 1 the count is zero and only the diagonal term remains.
                                temp = Complex<T>.Add(temp, BlasKernels<T>.Dot((n - j - 1), column.From(j+1), x.From(j+1)));
                                i = n;
                            }
                            else
                            {
                                if (nounit) temp = Complex<T>.ConjugateMultiply(a[j, j], temp);
                                temp = Complex<T>.Add(temp, BlasKernels<T>.ConjugateDot((n - j - 1), column.From(j+1), x.From(j+1)));
                                i = n;
                            }
                            array[j] = temp;
                        }

                    }
                    else
                    {
                        // jx starts at x[0], and ix is advanced by incx before each read, so the
                        // first value read is x[j + 1].
                        jx = kx - 1;
                        for (j = 0; j < n; j++)
                        {
                            column = a.Column(j);
                            temp = array[jx];
                            ix = jx;
                            if (noconj)
                            {
                                if (nounit) temp = Complex<T>.Multiply(temp, a[j, j]);
                                for (i = j + 1; i < n; i++)
                                {
                                    ix = ix + incx;
                                    temp = Complex<T>.Add(temp, Complex<T>.Multiply(column[i], array[ix]));
                                }

                            }
                            else
                            {
                                if (nounit) temp = Complex<T>.ConjugateMultiply(a[j, j], temp);
                                for (i = j + 1; i < n; i++)
                                {
                                    ix = ix + incx;
                                    temp = Complex<T>.Add(temp, Complex<T>.ConjugateMultiply(column[i], array[ix]));
                                }

                            }
                            array[jx] = temp;
                            jx = jx + incx;
                        }
                    }
                }
            }
        }

        // from ZTRSM.f from LAPACK
        public override void TriangularSolveInPlace(
            MatrixOperationSide side,
            MatrixTriangle uplo,
            TransposeOperation transa,
            MatrixDiagonal diag,
            int m,
            int n,
            Complex<T> alpha,
            Array2D<Complex<T>> a,
            Array2D<Complex<T>> b)
        {
            Complex<T> temp = default(Complex<T>);

            int i = 0;
            int info = 0;
            int j = 0;
            int k = 0;
            // Order of the square matrix A: m when A acts on B from the left and n when it acts
            // from the right; it is used only in the lda check.
            int nrowa = 0;
            bool lside = false;
            bool noconj = false;
            bool nounit = false;
            bool upper = false;

            int lda = a.LeadingDimension;
            int ldb = b.LeadingDimension;

            // Test the input parameters.

            lside = (side == MatrixOperationSide.Left);
            if (lside)
            {
                nrowa = m;
            }
            else
            {
                nrowa = n;
            }
            noconj = (transa == TransposeOperation.Transpose);
            nounit = (diag == MatrixDiagonal.NonUnitDiagonal);
            upper = (uplo == MatrixTriangle.Upper);

            info = 0;
            // Validation runs in argument order and stops at the first failure; the codes are
            // argument positions of the Fortran routine, so lda and ldb report 9 and 11, and codes
            // 7, 8 and 10 are never produced.
            if ((!lside) && (side != MatrixOperationSide.Right))
            {
                info = 1;
            }
            else if ((!upper) && (uplo != MatrixTriangle.Lower))
            {
                info = 2;
            }
            else if ((!((transa == TransposeOperation.None) ||
                        (transa == TransposeOperation.Transpose) ||
                        (transa == TransposeOperation.ConjugateTranspose))))
            {
                info = 3;
            }
            else if (!((diag == MatrixDiagonal.UnitDiagonal) ||
                       (diag == MatrixDiagonal.NonUnitDiagonal)))
            {
                info = 4;
            }
            else if (!(m >= 0))
            {
                info = 5;
            }
            else if (!(n >= 0))
            {
                info = 6;
            }
            else if (!(lda >= Math.Max(1, nrowa)))
            {
                info = 9;
            }
            else if (!(ldb >= Math.Max(1, m)))
            {
                info = 11;
            }

            // On any failure B is left unchanged and the method returns after reporting through
            // XERBLA.
            if (info != 0)
            {
                XERBLA("ZTRSM ", info);
                return;
            }

            // Quick return if possible.

            if (m == 0 || n == 0)
                return;

            // And when alpha == Complex<T>.Zero.

            Array1D<Complex<T>> column;
            // A zero alpha makes the result zero whatever A holds, so B is cleared and A is not
            // read at all.
            if (object.Equals(alpha, Complex<T>.Zero))
            {
                for (j = 0; j < n; j++)
                {
                    column = b.Column(j);
                    BlasKernels<Complex<T>>.Fill(m, Complex<T>.Zero, column);
                    i = m;
                }
                return;
            }

            // Start the operations.

            Array1D<Complex<T>> bColumnI;
            
            if (lside)
            {
                if (transa == TransposeOperation.None)
                {
                    //Form  B := alpha*inv( A )*B.

                    if (upper)
                    {
                        // Back substitution for each column of B: alpha is applied to the whole
                        // column first, then unknowns are solved from the last row up, and each
                        // solved value is eliminated from the rows above it.
                        for (j = 0; j < n; j++)
                        {
                            bColumnI = b.Column(j);
                            if ((!(alpha == Complex<T>.One)))
                            {
                                BlasKernels<T>.Scale(m, alpha, bColumnI);
                                i = m;
                            }
                            for (k = m - 1; k >= 0; k--)
                            {
                                column = a.Column(k);
                                // A zero right-hand entry gives a zero unknown that contributes
                                // nothing to the rows above, so both the division by a[k, k] and
                                // the elimination are skipped.
                                if (!(bColumnI[k] == Complex<T>.Zero))
                                {
                                    if (nounit)
                                        bColumnI[k] = Complex<T>.Divide(bColumnI[k], a[k, k]);
                                    // Subtracts the solved b[k] times the first k entries of
                                    // column k of A from the first k entries of the column of B;
                                    // for k = 0 the count is zero.
                                    BlasKernels<T>.AddScaled(k, bColumnI, Complex<T>.Negate(bColumnI[k]), column);
                                    i = k;
                                }
                            }
                        }

                    }
                    else
                    {
                        // Forward substitution for a lower triangle: unknowns are solved from the
                        // top row down and eliminated from the rows below.
                        for (j = 0; j < n; j++)
                        {
                            bColumnI = b.Column(j);
                            if ((!(alpha == Complex<T>.One)))
                            {
                                BlasKernels<T>.Scale(m, alpha, bColumnI);
                                i = m;
                            }
                            for (k = 0; k < m; k++)
                            {
                                column = a.Column(k);
                                if (!(bColumnI[k] == Complex<T>.Zero))
                                {
                                    if (nounit)
                                        bColumnI[k] = Complex<T>.Divide(bColumnI[k], a[k, k]);
                                    // Both the column of B and column k of A are offset to k + 1,
                                    // so the update covers rows k + 1 through m - 1; for the last
                                    // k the count is zero.
                                    BlasKernels<T>.AddScaled((m - k - 1), bColumnI.From(k + 1), Complex<T>.Negate(bColumnI[k]), column.From(k + 1));
                                    i = m;
                                }
                            }
                        }
                    }
                }
                else
                {
                    //Form  B := alpha*inv( A' )*B or B := alpha*inv( conjg( A' ) )
                    //*B.
                    
                    if (upper)
                    {
                        // The transposed upper system is a forward substitution: entry i becomes
                        // alpha times its input minus the dot product of column i of A with the i
                        // entries above it, which already hold solved values.
                        for (j = 0; j < n; j++)
                        {
                            bColumnI = b.Column(j);
                            for (i = 0; i < m; i++)
                            {
                                column = a.Column(i);

                                // Alpha is applied here, once per entry and just before that entry
                                // is overwritten, instead of by scaling the column first; the
                                // solved entries used by the dot product were themselves computed
                                // from scaled inputs.
                                temp = Complex<T>.Multiply(alpha, bColumnI[i]);
                                if (noconj)
                                {
                                    temp = Complex<T>.Subtract(temp, BlasKernels<T>.Dot(i, column, bColumnI));
                                    k = i;
                                    if (nounit) temp = Complex<T>.Divide(temp, a[i, i]);
                                }
                                else
                                {
                                    temp = Complex<T>.Subtract(temp, BlasKernels<T>.ConjugateDot(i, column, bColumnI));
                                    k = i;
                                    // For the conjugate transpose the divisor is the conjugate of
                                    // the diagonal entry, matching the conjugated dot product
                                    // above.
                                    if (nounit) temp = Complex<T>.Divide(temp, Complex<T>.Conjugate(a[i, i]));
                                }
                                bColumnI[i] = temp;
                            }
                        }
                    }
                    else
                    {
                        // The lower-triangle transposed case runs bottom up, so the dot product
                        // uses the m - i - 1 entries below i, which are already solved.
                        for (j = 0; j < n; j++)
                        {
                            bColumnI = b.Column(j);
                            for (i = m - 1; i >= 0; i--)
                            {
                                column = a.Column(i);
                                temp = Complex<T>.Multiply(alpha, bColumnI[i]);
                                if (noconj)
                                {
                                    temp = Complex<T>.Subtract(temp, BlasKernels<T>.Dot((m - i - 1), column.From(i+1), bColumnI.From(i+1)));
                                    k = m;
                                    if (nounit) temp = Complex<T>.Divide(temp, a[i, i]);
                                }
                                else
                                {
                                    temp = Complex<T>.Subtract(temp, BlasKernels<T>.ConjugateDot((m - i - 1), column.From(i+1), bColumnI.From(i+1)));
                                    k = m;
                                    if (nounit) temp = Complex<T>.Divide(temp, Complex<T>.Conjugate(a[i, i]));
                                }
                                bColumnI[i] = temp;
                            }
                        }
                    }
                }
            }
            else
            {
                if (transa == TransposeOperation.None)
                {
                    //Form  B := alpha*B*inv( A ).

                    Array1D<Complex<T>> column2;
                    if (upper)
                    {
                        // For B times inv(A) with A upper, solution column j depends only on
                        // solution columns 0 to j - 1, so columns run left to right: scale by
                        // alpha, subtract a[k, j] times each finished column k < j, then divide by
                        // a[j, j].
                        for (j = 0; j < n; j++)
                        {
                            bColumnI = b.Column(j);
                            column = a.Column(j);
                            if (!object.Equals(alpha, Complex<T>.One))
                            {
                                BlasKernels<T>.Scale(m, alpha, bColumnI);
                                i = m;
                            }
                            for (k = 0; k < j; k++)
                            {
                                column2 = b.Column(k);
                                // Zero entries in column j of A are skipped, which saves a full
                                // pass over the m rows of B.
                                if (!(column[k] == Complex<T>.Zero))
                                {
                                    BlasKernels<T>.AddScaled(m, bColumnI, Complex<T>.Negate(column[k]), column2);
                                    i = m;
                                }
                            }

                            if (nounit)
                            {
                                // The division is done as a single reciprocal followed by scaling
                                // the whole column, so a[j, j] is inverted once per column.
                                temp = Complex<T>.Divide(Complex<T>.One, a[j, j]);
                                BlasKernels<T>.Scale(m, temp, bColumnI);
                                i = m;
                            }
                        }
                    }
                    else
                    {
                        // For a lower triangle, column j depends on the later solution columns, so
                        // columns run right to left and subtract a[k, j] times column k for every
                        // k > j.
                        for (j = n - 1; j >= 0; j--)
                        {
                            bColumnI = b.Column(j);
                            column = a.Column(j);
                            if (!(object.Equals(alpha, Complex<T>.One)))
                            {
                                BlasKernels<T>.Scale(m, alpha, bColumnI);
                                i = m;
                            }
                            for (k = j + 1; k < n; k++)
                            {
                                column2 = b.Column(k);
                                if (!(column[k] == Complex<T>.Zero))
                                {
                                    BlasKernels<T>.AddScaled(m, bColumnI, Complex<T>.Negate(column[k]), column2);
                                    i = m;
                                }
                            }
                            if (nounit)
                            {
                                temp = Complex<T>.Divide(Complex<T>.One, a[j, j]);
                                BlasKernels<T>.Scale(m, temp, bColumnI);
                                i = m;
                            }
                        }
                    }
                }
                else
                {
                    //Form  B := alpha*B*inv( A' ) or B := alpha*B*inv( conjg( A' ) ).

                    Array1D<Complex<T>> column2;
                    if (upper)
                    {
                        // For B times inv(A') with A upper, the last column is solved first; each
                        // column k is divided by its diagonal entry and then used to remove its
                        // contribution a[j, k] from every earlier column j < k.
                        for (k = n-1; k >= 0; k--)
                        {
                            bColumnI = b.Column(k);
                            column2 = a.Column(k);
                            if (nounit)
                            {
                                if (noconj)
                                    temp = Complex<T>.Divide(Complex<T>.One, a[k, k]);
                                else
                                    temp = Complex<T>.Divide(Complex<T>.One, Complex<T>.Conjugate(a[k, k]));
                                BlasKernels<T>.Scale(m, temp, bColumnI);
                                i = m;
                            }
                            for (j = 0; j < k; j++)
                            {
                                column = b.Column(j);
                                if (!(column2[j] == Complex<T>.Zero))
                                {
                                    // The transpose uses a[j, k] as stored, and the conjugate
                                    // transpose uses its conjugate, matching the conjugated
                                    // divisor above.
                                    if (noconj)
                                        temp = column2[j];
                                    else
                                        temp = Complex<T>.Conjugate(column2[j]);
                                    // Updates column j of B in place by subtracting temp times the
                                    // finished column k.
                                    BlasKernels<T>.AddScaled(m, column, Complex<T>.Negate(temp),bColumnI);
                                    i = m;

                                }
                            }
                            // Alpha is applied to column k only after that column has served in
                            // the eliminations: the arithmetic stays on the unscaled system, whose
                            // solution times alpha is the result. Earlier columns received
                            // unscaled contributions and are scaled exactly once when their own
                            // turn comes.
                            if (!(object.Equals(alpha, Complex<T>.One)))
                            {
                                BlasKernels<T>.Scale(m, alpha, bColumnI);
                                i = m;
                            }
                        }
                    }
                    else
                    {
                        // The lower-triangle counterpart solves columns from first to last and
                        // eliminates each finished column from the later columns j > k, again
                        // applying alpha last.
                        for (k = 0; k < n; k++)
                        {
                            bColumnI = b.Column(k);
                            column2 = a.Column(k);
                            if (nounit)
                            {
                                if (noconj)
                                    temp = Complex<T>.Divide(Complex<T>.One, a[k, k]);
                                else
                                    temp = Complex<T>.Divide(Complex<T>.One, Complex<T>.Conjugate(a[k, k]));
                                BlasKernels<T>.Scale(m, temp, bColumnI);
                                i = m;
                            }
                            for (j = k + 1; j < n; j++)
                            {
                                column = b.Column(j);
                                if (!(column2[j] == Complex<T>.Zero))
                                {
                                    if (noconj)
                                        temp = column2[j];
                                    else
                                        temp = Complex<T>.Conjugate(column2[j]);
                                    BlasKernels<T>.AddScaled(m, column, Complex<T>.Negate(temp), bColumnI);
                                    i = m;

                                }
                            }
                            if (!(object.Equals(alpha, Complex<T>.One)))
                            {
                                BlasKernels<T>.Scale(m, alpha, bColumnI);
                                i = m;
                            }
                        }
                    }
                }
            }
        }

    }
}
