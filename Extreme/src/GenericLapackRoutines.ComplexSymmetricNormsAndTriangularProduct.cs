using System;
using System.Linq;
using Extreme.Collections;
using Extreme.Mathematics;
namespace Extreme {
    internal partial class GenericLapackRoutines<A> {
        public static A ComplexSymmetricNorm(MatrixNorm norm, MatrixTriangle triangle, int n, Array2D<Complex<A>> a,
            Array1D<A> work) {
            var result = Operations<A>.Zero;
            var i = 0;
            var j = 0;
            var absValue = Operations<A>.Zero;
            var scale = Operations<A>.Zero;
            var sum = Operations<A>.Zero;
            var value = Operations<A>.Zero;
            var lda = a.LeadingDimension;
            Array1D<Complex<A>> column;
            if (n == 0) value = Operations<A>.Zero;
            else if (norm == MatrixNorm.Maximum) {
                value = Operations<A>.Zero;
                if (triangle == MatrixTriangle.Upper) for (j = 0; j < n; ++j) {
                    column = a.Column(j);
                    for (i = 0; i <= j; ++i) {
                        sum = Complex<A>.Abs(column[i]);
                        // A NaN entry always replaces the running maximum (assuming O tests for
                        // NaN), so a NaN anywhere makes the norm NaN instead of being lost behind
                        // the strict less-than.
                        if (Operations<A>.LessThan.Invoke(value, sum) || Operations<A>.IsNaN(sum)) value = sum;
                    }
                } else for (j = 0; j < n; ++j) {
                    column = a.Column(j);
                    for (i = j; i < n; ++i) {
                        sum = Complex<A>.Abs(column[i]);
                        if (Operations<A>.LessThan.Invoke(value, sum) || Operations<A>.IsNaN(sum)) value = sum;
                    }
                }
            } else if (norm == MatrixNorm.InfinityNorm || norm == MatrixNorm.OneNorm) {
                value = Operations<A>.Zero;
                if (triangle == MatrixTriangle.Upper) {
                    for (j = 0; j < n; ++j) {
                        column = a.Column(j);
                        sum = Operations<A>.Zero;
                        // In the upper case work is read here before any reset in this method, and
                        // work[i] for i < j is only ever added to. The caller must pass work
                        // zeroed over its first n entries, or the sums include stale values.
                        for (i = 0; i < j; ++i) {
                            absValue = Complex<A>.Abs(column[i]);
                            sum = Operations<A>.Add.Invoke(sum, absValue);
                            // Entry (i,j) also stands for its mirror (j,i), so it is added both to
                            // the column sum for j and, through work[i], to the row sum for i. One
                            // and infinity norms coincide for a symmetric matrix.
                            work[i] = Operations<A>.Add.Invoke(work[i], absValue);
                        }
                        // Column j has no entries left to visit below the diagonal, so work[j] is
                        // final here. Later columns add only to work[i] for i < their index.
                        work[j] = Operations<A>.Add.Invoke(sum, Complex<A>.Abs(a[j, j]));
                    }
                    for (i = 0; i < n; ++i) {
                        sum = work[i];
                        if (Operations<A>.LessThan.Invoke(value, sum) || Operations<A>.IsNaN(sum)) value = sum;
                    }
                } else {
                    // The lower case clears work itself, because work[j] collects contributions
                    // from earlier columns before column j adds its own diagonal and
                    // below-diagonal part.
                    ArrayKernels.O<A>(n, Operations<A>.Zero, work);
                    i = n;
                    for (j = 0; j < n; ++j) {
                        column = a.Column(j);
                        // When column j is reached, work[j] already holds |a(j,k)| for every k <
                        // j, so sum is the complete sum of absolute values for that row and
                        // column.
                        sum = Operations<A>.Add.Invoke(work[j], Complex<A>.Abs(a[j, j]));
                        for (i = j + 1; i < n; ++i) {
                            absValue = Complex<A>.Abs(column[i]);
                            sum = Operations<A>.Add.Invoke(sum, absValue);
                            work[i] = Operations<A>.Add.Invoke(work[i], absValue);
                        }
                        if (Operations<A>.LessThan.Invoke(value, sum) || Operations<A>.IsNaN(sum)) value = sum;
                    }
                }
            } else if (norm == MatrixNorm.Frobenius || norm == default(MatrixNorm)) {
                // Scaled sum of squares: the norm is scale*sqrt(sum), which avoids overflow when
                // squaring large entries. scale 0 with sum 1 represents an empty sum.
                scale = Operations<A>.Zero;
                sum = Operations<A>.One;
                if (triangle == MatrixTriangle.Upper) {
                    // Upper off-diagonal part is rows 0..j-1 of column j, so j entries. Column 0
                    // has none, which is why j starts at 1.
                    for (j = 1; j < n; ++j) {
                        GenericLapackRoutines<A>.Z(j, (ArraySlice<Complex<A>>)a.Column(j), ref scale, ref sum);
                    }
                } else {
                    // Lower off-diagonal part of column j is rows j+1..n-1, so n-j-1 entries. The
                    // last column has none, which is why j stops at n-2.
                    for (j = 0; j <= n - 2; ++j) {
                        GenericLapackRoutines<A>.Z(n - j - 1, (ArraySlice<Complex<A>>)a.ColumnFrom(j + 1, j), ref scale, ref sum);
                    }
                }
                // Each off-diagonal entry occurs twice in the full matrix. Doubling sum doubles
                // scale²·sum without changing scale. Example: off-diagonal 3 and diagonal 0 gives
                // scale 3, sum 2, norm 3·√2.
                sum = Operations<A>.Multiply.Invoke(Operations<A>.FromInt32.Invoke(2), sum);
                // A stride of lda+1 steps along the diagonal, so the n diagonal entries are added
                // once each after the doubling.
                GenericLapackRoutines<A>.Z(n, a.VectorFrom(0, 0, lda + 1), ref scale, ref sum);
                value = Operations<A>.Multiply.Invoke(scale, Operations<A>.Sqrt(sum));
            }
            result = value;
            return result;
        }
        /// <summary>
        /// Same as ComplexSymmetricNorm, except that only the real part of each diagonal entry is
        /// read, because the imaginary part of a Hermitian diagonal is taken as zero.
        /// </summary>
        public static A HermitianNorm(MatrixNorm norm, MatrixTriangle triangle, int n,
            Array2D<Complex<A>> a, Array1D<A> work) {
            var result = Operations<A>.Zero;
            var i = 0;
            var j = 0;
            var absValue = Operations<A>.Zero;
            var scale = Operations<A>.Zero;
            var sum = Operations<A>.Zero;
            var value = Operations<A>.Zero;
            var lda = a.LeadingDimension;
            Array1D<Complex<A>> column;
            if (n == 0) value = Operations<A>.Zero;
            else if (norm == MatrixNorm.Maximum) {
                value = Operations<A>.Zero;
                if (triangle == MatrixTriangle.Upper) for (j = 0; j < n; ++j) {
                    column = a.Column(j);
                    for (i = 0; i < j; ++i) {
                        sum = Complex<A>.Abs(column[i]);
                        if (Operations<A>.LessThan.Invoke(value, sum) || Operations<A>.IsNaN(sum)) value = sum;
                    }
                    // Any imaginary part stored on the diagonal is ignored.
                    sum = Operations<A>.Abs(a[j, j].Re);
                    if (Operations<A>.LessThan.Invoke(value, sum) || Operations<A>.IsNaN(sum)) value = sum;
                } else for (j = 0; j < n; ++j) {
                    column = a.Column(j);
                    sum = Operations<A>.Abs(a[j, j].Re);
                    if (Operations<A>.LessThan.Invoke(value, sum) || Operations<A>.IsNaN(sum)) value = sum;
                    for (i = j + 1; i < n; ++i) {
                        sum = Complex<A>.Abs(column[i]);
                        if (Operations<A>.LessThan.Invoke(value, sum) || Operations<A>.IsNaN(sum)) value = sum;
                    }
                }
            } else if (norm == MatrixNorm.InfinityNorm || norm == MatrixNorm.OneNorm) {
                value = Operations<A>.Zero;
                if (triangle == MatrixTriangle.Upper) {
                    for (j = 0; j < n; ++j) {
                        column = a.Column(j);
                        sum = Operations<A>.Zero;
                        for (i = 0; i < j; ++i) {
                            absValue = Complex<A>.Abs(column[i]);
                            sum = Operations<A>.Add.Invoke(sum, absValue);
                            work[i] = Operations<A>.Add.Invoke(work[i], absValue);
                        }
                        work[j] = Operations<A>.Add.Invoke(sum, Operations<A>.Abs(a[j, j].Re));
                    }
                    for (i = 0; i < n; ++i) {
                        sum = work[i];
                        if (Operations<A>.LessThan.Invoke(value, sum) || Operations<A>.IsNaN(sum)) value = sum;
                    }
                } else {
                    ArrayKernels.O<A>(n, Operations<A>.Zero, work);
                    i = n;
                    for (j = 0; j < n; ++j) {
                        column = a.Column(j);
                        sum = Operations<A>.Add.Invoke(work[j], Operations<A>.Abs(a[j, j].Re));
                        for (i = j + 1; i < n; ++i) {
                            absValue = Complex<A>.Abs(column[i]);
                            sum = Operations<A>.Add.Invoke(sum, absValue);
                            work[i] = Operations<A>.Add.Invoke(work[i], absValue);
                        }
                        if (Operations<A>.LessThan.Invoke(value, sum) || Operations<A>.IsNaN(sum)) value = sum;
                    }
                }
            } else if (norm == MatrixNorm.Frobenius || norm == default(MatrixNorm)) {
                scale = Operations<A>.Zero;
                sum = Operations<A>.One;
                if (triangle == MatrixTriangle.Upper) {
                    for (j = 1; j < n; ++j) {
                        GenericLapackRoutines<A>.Z(j, (ArraySlice<Complex<A>>)a.Column(j), ref scale, ref sum);
                    }
                } else {
                    for (j = 0; j <= n - 2; ++j) {
                        GenericLapackRoutines<A>.Z(n - j - 1, (ArraySlice<Complex<A>>)a.ColumnFrom(j + 1, j), ref scale, ref sum);
                    }
                }
                sum = Operations<A>.Multiply.Invoke(Operations<A>.FromInt32.Invoke(2), sum);
                // The diagonal is real here, so it is folded in by hand with the same scaled
                // update that Z applies. Zeros are skipped, so scale is never divided by zero.
                for (i = 0; i < n; ++i) {
                    if (Operations<A>.NotEqualTo.Invoke(a[i, i].Re, Operations<A>.Zero)) {
                        absValue = Operations<A>.Abs(a[i, i].Re);
                        // When a new entry exceeds scale, the old sum is rescaled by (old/new)²
                        // and scale moves up. Example: scale 2, sum 1, entry 4 gives sum 1 +
                        // 1·(2/4)² = 1.25 and scale 4.
                        if (Operations<A>.LessThan.Invoke(scale, absValue)) {
                            sum = Operations<A>.Add.Invoke(Operations<A>.One, Operations<A>.Multiply.Invoke(sum, Operations<A>.Pow(Operations<A>.Divide.Invoke(scale, absValue), 2)));
                            scale = absValue;
                        } else sum = Operations<A>.Add.Invoke(sum, Operations<A>.Pow(Operations<A>.Divide.Invoke(absValue, scale), 2));
                    }
                }
                value = Operations<A>.Multiply.Invoke(scale, Operations<A>.Sqrt(sum));
            }
            result = value;
            return result;
        }
        /// <summary>
        /// Overwrites the stored triangle in place with U·Uᴴ (upper) or Lᴴ·L (lower). Only that
        /// triangle is read and written.
        /// </summary>
        public static void TriangularProductUnblocked(MatrixTriangle triangle, int n, Array2D<Complex<A>> a, out int info) {
            info = 0;
            var blas = Mathematics.Generic.CoreImplementations<A>.Blas;
            var upper = false;
            var i = 0;
            var aii = Operations<A>.Zero;
            var lda = a.LeadingDimension;
            info = 0;
            upper = (triangle == MatrixTriangle.Upper);
            // Info codes follow the position of the bad argument: -1 triangle, -2 n, -4 leading
            // dimension. The error is reported through XERBLA and the matrix is left as it was.
            if (!upper && (triangle != MatrixTriangle.Lower)) info = -1;
            else if (n < 0) info = -2;
            else if (lda < Math.Max(1, n)) info = -4;
            if (info != 0) {
                blas.XERBLA("ZLAUU2", -info);
                return;
            }
            if (n == 0) return;
            if (upper) {
                for (i = 0; i < n; ++i) {
                    var column = a.Column(i);
                    // The new diagonal value is needed before the diagonal is overwritten, so the
                    // old real part is kept in aii first.
                    aii = a[i, i].Re;
                    if (i + 1 < n) {
                        var row = a.RowFrom(i, i + 1);
                        // New (i,i) is aii² plus the squared length of the rest of row i. This
                        // must come before row i is changed below.
                        a[i, i] = new Complex<A>(Operations<A>.Add.Invoke(Operations<A>.Multiply.Invoke(aii, aii), blas.ConjugateDotProduct(n - i - 1, row, row).Re));
                        // The row is conjugated for the matrix-vector product and conjugated back
                        // afterwards, so its stored values return to what they were.
                        GenericLapackRoutines<A>.O(n - i - 1, row);
                        blas.MultiplyAndAddInPlace(TransposeOperation.None,
                            i, n - i - 1,
                            Complex<A>.One, a.From(0, i + 1), row,
                            new Complex<A>(aii), (ArraySlice<Complex<A>>)column);
                        GenericLapackRoutines<A>.O(n - i - 1, row);
                    } else blas.MultiplyInPlace(i + 1, aii, (ArraySlice<Complex<A>>)column);
                }
            } else {
                for (i = 0; i < n; ++i) {
                    var row = a.Row(i);
                    aii = a[i, i].Re;
                    if (i + 1 < n) {
                        var column = a.ColumnFrom(i + 1, i);
                        a[i, i] = new Complex<A>(Operations<A>.Add.Invoke(Operations<A>.Multiply.Invoke(aii, aii), blas.ConjugateDotProduct(n - i - 1, (ArraySlice<Complex<A>>)column, (ArraySlice<Complex<A>>)column).Re));
                        // Same conjugate and restore around the product, applied here to the first
                        // i entries of row i.
                        GenericLapackRoutines<A>.O(i, row);
                        blas.MultiplyAndAddInPlace(TransposeOperation.ConjugateTranspose,
                            n - i - 1, i,
                            Complex<A>.One, a.From(i + 1, 0), (ArraySlice<Complex<A>>)column,
                            new Complex<A>(aii), row);
                        GenericLapackRoutines<A>.O(i, row);
                    } else blas.MultiplyInPlace(i + 1, aii, row);
                }
            }
        }
        public static void TriangularProduct(MatrixTriangle triangle, int n, Array2D<Complex<A>> a, out int info) {
            info = 0;
            var upper = false;
            var i = 0;
            var blockWidth = 0;
            var blockSize = 0;
            var lda = a.LeadingDimension;
            info = 0;
            upper = (triangle == MatrixTriangle.Upper);
            if (!upper && (triangle != MatrixTriangle.Lower)) info = -1;
            else if (n < 0) info = -2;
            else if (lda < Math.Max(1, n)) info = -4;
            if (info != 0) {
                Mathematics.Generic.CoreImplementations<A>.Blas.XERBLA("ZLAUUM", -(info));
                return;
            }
            if (n == 0) return;
            // Block size comes from the tuning query. Values of 1 or below, or at least n, use the
            // unblocked routine on the whole matrix.
            blockSize = GenericLapackRoutines<A>.Ilaenv(1, "ZLAUUM", Mathematics.LinearAlgebra.Implementation.ManagedLapack.ToLapackChar(triangle).ToString(), n, -1, -1, -1);
            if (blockSize <= 1 || blockSize >= n) {
                GenericLapackRoutines<A>.TriangularProductUnblocked(triangle, n, a, out info);
            } else if (upper) {
                for (i = 0; i <= n - 1; i += blockSize) {
                    blockWidth = Math.Min(blockSize, n - i);
                    // Block columns are handled left to right. Each step first updates the
                    // off-diagonal block above the diagonal block using the still-original
                    // diagonal block, and only then overwrites that diagonal block.
                    Mathematics.Generic.CoreImplementations<A>.Blas.TriangularMultiplyInPlace(MatrixOperationSide.Right, MatrixTriangle.Upper, TransposeOperation.ConjugateTranspose, MatrixDiagonal.NonUnitDiagonal, i, blockWidth, Complex<A>.One, a.From(i, i), a.From(0, i));
                    GenericLapackRoutines<A>.TriangularProductUnblocked(MatrixTriangle.Upper, blockWidth, a.From(i, i), out info);
                    if (i + blockWidth < n) {
                        // The trailing columns are still untouched here, so the rows of the
                        // current block still hold the original factor.
                        Mathematics.Generic.CoreImplementations<A>.Blas.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.ConjugateTranspose, i, blockWidth, n - i - blockWidth, Complex<A>.One, a.From(0, i + blockWidth), a.From(i, i + blockWidth), Complex<A>.One, a.From(0, i));
                        // This adds the trailing part's contribution to the diagonal block, which
                        // the unblocked call above has already formed, so the two parts sum to the
                        // full result.
                        Mathematics.Generic.CoreImplementations<A>.Blas.HermitianRankUpdate(MatrixTriangle.Upper, TransposeOperation.None, blockWidth, n - i - blockWidth, Operations<A>.One, a.From(i, i + blockWidth), Operations<A>.One, a.From(i, i));
                    }
                }
            } else {
                for (i = 0; i <= n - 1; i += blockSize) {
                    blockWidth = Math.Min(blockSize, n - i);
                    // Mirror of the upper case. Block rows are handled top to bottom, and the
                    // block row left of the diagonal is updated before the diagonal block changes.
                    Mathematics.Generic.CoreImplementations<A>.Blas.TriangularMultiplyInPlace(MatrixOperationSide.Left, MatrixTriangle.Lower, TransposeOperation.ConjugateTranspose, MatrixDiagonal.NonUnitDiagonal, blockWidth, i, Complex<A>.One, a.From(i, i), a.From(i, 0));
                    GenericLapackRoutines<A>.TriangularProductUnblocked(MatrixTriangle.Lower, blockWidth, a.From(i, i), out info);
                    if (i + blockWidth < n) {
                        Mathematics.Generic.CoreImplementations<A>.Blas.MultiplyAndAddInPlace(TransposeOperation.ConjugateTranspose, TransposeOperation.None, blockWidth, i, n - i - blockWidth, Complex<A>.One, a.From(i + blockWidth, i), a.From(i + blockWidth, 0), Complex<A>.One, a.From(i, 0));
                        Mathematics.Generic.CoreImplementations<A>.Blas.HermitianRankUpdate(MatrixTriangle.Lower, TransposeOperation.ConjugateTranspose, blockWidth, n - i - blockWidth, Operations<A>.One, a.From(i + blockWidth, i), Operations<A>.One, a.From(i, i));
                    }
                }
            }
        }
    }
}
