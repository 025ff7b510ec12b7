using System;


namespace Extreme.Mathematics.LinearAlgebra.Providers {
  /// <summary>
  /// Provides a managed implementation of the level-2 complex BLAS routines.
  /// </summary>
  public sealed class ManagedComplexBlasLevel2 : ComplexBlasLevel2 {
    /// <summary>
    /// Reference to level-1 BLAS, with wihch we call level-1 routines.
    /// </summary>
    internal ComplexBlasLevel1 blas_level1;

    /// <summary>
    /// The level-1 provider is stored as given and is used for the initial beta scaling of y in
    /// Zgemv_N, Zgemv_R and Zhemv.
    /// </summary>
    internal ManagedComplexBlasLevel2(ComplexBlasLevel1 level1) {
      this.blas_level1 = level1;
    }

    /// <summary>
    /// Performs the matrix-vector product.
    /// </summary>
    /// <param name="transA">The transpose operation.</param>
    /// <param name="m">The number of rows of <paramref name="a"/>.</param>
    /// <param name="n">The number of columns of <paramref name="a"/>.</param>
    /// <param name="alpha">The value of the scaling parameter.</param>
    /// <param name="a">The matrix.</param>
    /// <param name="aOffset">The starting index of the matrix.</param>
    /// <param name="lda">The leading array dimension of the matrix.</param>
    /// <param name="x">The source vector.</param>
    /// <param name="xOffset">The starting index of the source vector.</param>
    /// <param name="incx">The increment of the source vector.</param>
    /// <param name="beta">The value of the scaling parameter.</param>
    /// <param name="y">The target vector.</param>
    /// <param name="yOffset">The starting index of the target vector.</param>
    /// <param name="incy">The increment of the target vector.</param>
    public override void Zgemv(TransposeOperation transA,
      int m, int n,
      DoubleComplex alpha, DoubleComplex[] a, int aOffset, int lda,
      DoubleComplex[] x, int xOffset, int incx,
      DoubleComplex beta, DoubleComplex[] y, int yOffset, int incy) {
      // The quick return comes before argument validation. A call with m or n equal to zero, or
      // with alpha zero and beta one, returns without checking the arrays, so null arrays are
      // accepted in those cases.
      if ((m == 0 || n == 0) || (alpha == 0.0 && beta == 1.0)) return;

      if (m < 0) throw new ArgumentOutOfRangeException("m");
      if (n < 0) throw new ArgumentOutOfRangeException("n");
      if (a == null) throw new ArgumentNullException("a");
      if (x == null) throw new ArgumentNullException("x");
      if (y == null) throw new ArgumentNullException("y");

      // Every case passes the full argument list on. Each helper assumes the sizes and arrays have
      // already been checked here.
      switch (transA) {
        case TransposeOperation.None:
          Zgemv_N(transA, m, n, alpha, a, aOffset, lda, x, xOffset, incx,
            beta, y, yOffset, incy);
          break;
        case TransposeOperation.ConjugateTranspose:
          Zgemv_C(transA, m, n, alpha, a, aOffset, lda, x, xOffset, incx,
            beta, y, yOffset, incy);
          break;
        case TransposeOperation.Conjugate:
          Zgemv_R(transA, m, n, alpha, a, aOffset, lda, x, xOffset, incx,
            beta, y, yOffset, incy);
          break;
        case TransposeOperation.Transpose:
          Zgemv_T(transA, m, n, alpha, a, aOffset, lda, x, xOffset, incx,
            beta, y, yOffset, incy);
          break;
        default:
          throw new ArgumentOutOfRangeException("transA");
      }
    }

    /// <summary>
    /// y = alpha*A*x + beta*y, with y of length m. This works column by column: each column of A is
    /// scaled by alpha*x[j] and added into y. A and x are read directly, so y must not share
    /// storage with them.
    /// </summary>
    private void Zgemv_N(TransposeOperation transA, int m, int n,
      DoubleComplex alpha, DoubleComplex[] a, int aOffset, int lda,
      DoubleComplex[] x, int xOffset, int incx,
      DoubleComplex beta, DoubleComplex[] y, int yOffset, int incy) {
      // y is scaled by beta first because every later step only accumulates into y. If alpha is
      // zero, the scaled y is the final result.
      blas_level1.Zscal(m, beta, y, yOffset, incy);
      if (alpha == 0.0) return;

      for (int j = 0; j < n; j++) {
        DoubleComplex z1 = x[xOffset + j * incx];
        DoubleComplex temp = alpha * z1;
        for (int i = 0; i < m; i++) {
          DoubleComplex z2 = a[aOffset + i + j * lda];
          DoubleComplex z3 = y[yOffset + i * incy];
          // The complex product a[i,j]*temp is written out in real and imaginary parts. For
          // example, (1+2i)*(3+4i) gives 3-8 = -5 real and 4+6 = 10 imaginary.
          y[yOffset + i * incy] = new DoubleComplex(
            z3.Re + z2.Re * temp.Re - z2.Im * temp.Im,
            z3.Im + z2.Re * temp.Im + z2.Im * temp.Re);
        }
      }
    }

    /// <summary>
    /// y = alpha*A^H*x + beta*y, with y of length n. Each y[i] is the dot product of conjugated
    /// column i of A with x, so columns are read contiguously.
    /// </summary>
    private void Zgemv_C(TransposeOperation transA, int m, int n,
      DoubleComplex alpha, DoubleComplex[] a, int aOffset, int lda,
      DoubleComplex[] x, int xOffset, int incx,
      DoubleComplex beta, DoubleComplex[] y, int yOffset, int incy) {
      // When alpha is zero, A and x are never read and only the beta scaling is applied. Beta
      // equal to zero writes exact zeros instead of multiplying, so NaN or infinity already in y
      // does not survive.
      if (alpha == 0.0) {
        if (beta == 0.0) {
          for (int lenY = 0; lenY < n; lenY++) {
            y[yOffset + lenY * incy] = DoubleComplex.Zero;
          }
        } else {
          for (int i = 0; i < n; i++) {
            y[yOffset + i * incy] *= beta;
          }
        }
      } else {
        for (int i = 0; i < n; i++) {
          // Beta is applied to y[i] just before its dot product is added. Beta equal to one skips
          // the multiplication, and beta equal to zero clears y[i] so that old NaN values are
          // dropped.
          if (beta == 0.0) {
            y[yOffset + i * incy] = DoubleComplex.Zero;
          } else if (beta != 1.0) {
            y[yOffset + i * incy] *= beta;
          }

          DoubleComplex z1 = DoubleComplex.Zero;
          for (int row = 0; row < m; row++) {
            z1 += DoubleComplex.ConjugateMultiply(
              a[aOffset + row + i * lda], x[xOffset + row * incx]);
          }

          y[yOffset + i * incy] += alpha * z1;
        }
      }
    }

    /// <summary>
    /// y = alpha*conj(A)*x + beta*y, with y of length m. This has the same column-by-column layout
    /// as Zgemv_N.
    /// </summary>
    private void Zgemv_R(TransposeOperation transA, int m, int n,
      DoubleComplex alpha, DoubleComplex[] a, int aOffset, int lda,
      DoubleComplex[] x, int xOffset, int incx,
      DoubleComplex beta, DoubleComplex[] y, int yOffset, int incy) {
      blas_level1.Zscal(m, beta, y, yOffset, incy);
      if (alpha == 0.0) return;

      for (int j = 0; j < n; j++) {
        DoubleComplex z1 = x[xOffset + j * incx];
        DoubleComplex temp = alpha * z1;
        for (int i = 0; i < m; i++) {
          DoubleComplex z2 = a[aOffset + i + j * lda];
          DoubleComplex z3 = y[yOffset + i * incy];
          // The signs are flipped against Zgemv_N to multiply by the conjugate of a[i,j]. For
          // example, conj(1+2i)*(3+4i) gives 3+8 = 11 real and 4-6 = -2 imaginary.
          y[yOffset + i * incy] = new DoubleComplex(
            z3.Re + z2.Re * temp.Re + z2.Im * temp.Im,
            z3.Im + z2.Re * temp.Im - z2.Im * temp.Re);
        }
      }
    }

    /// <summary>
    /// y = alpha*A^T*x + beta*y, with y of length n. This matches Zgemv_C except that the entries
    /// of A are not conjugated.
    /// </summary>
    private void Zgemv_T(TransposeOperation transA, int m, int n,
      DoubleComplex alpha, DoubleComplex[] a, int aOffset, int lda,
      DoubleComplex[] x, int xOffset, int incx,
      DoubleComplex beta, DoubleComplex[] y, int yOffset, int incy) {
      if (alpha == 0.0) {
        if (beta == 0.0) {
          for (int lenY = 0; lenY < n; lenY++) {
            y[yOffset + lenY * incy] = DoubleComplex.Zero;
          }
        } else {
          for (int i = 0; i < n; i++) {
            y[yOffset + i * incy] *= beta;
          }
        }
      } else {
        for (int i = 0; i < n; i++) {
          if (beta == 0.0) {
            y[yOffset + i * incy] = DoubleComplex.Zero;
          } else if (beta != 1.0) {
            y[yOffset + i * incy] *= beta;
          }

          DoubleComplex z1 = DoubleComplex.Zero;
          for (int row = 0; row < m; row++) {
            z1 += a[aOffset + row + i * lda] * x[xOffset + row * incx];
          }

          y[yOffset + i * incy] += alpha * z1;
        }
      }
    }

    /// <summary>
    /// Performs the matrix-vector product, where the matrix is triangular.
    /// </summary>
    /// <param name="triangleMode">Specifies whether the upper or lower triangle
    /// should be referenced.</param>
    /// <param name="transA">The transpose operation.</param>
    /// <param name="diag">Specifies whether the diagonal is treated as unit or
    /// non-unit.</param>
    /// <param name="n">The dimension of the matrix.</param>
    /// <param name="a">The matrix.</param>
    /// <param name="aOffset">The starting index of the matrix.</param>
    /// <param name="lda">The leading array dimension of the matrix.</param>
    /// <param name="x">The source and target vector.</param>
    /// <param name="xOffset">The starting index of the source/target
    /// vector.</param>
    /// <param name="incx">The increment of the source/target vector.</param>
    /// <remarks>The vector is updated to overhold the result of the
    /// operation.</remarks>
    public override void Ztrmv(MatrixTriangle triangleMode,
      TransposeOperation transA, MatrixDiagonal diag, int n,
      DoubleComplex[] a, int aOffset, int lda,
      DoubleComplex[] x, int xOffset, int incx) {
      if (n == 0) return;

      // Any value other than None, ConjugateTranspose or Transpose falls through to the conjugated
      // form. Unlike Zgemv, no exception is thrown for an unknown value.
      if (transA == TransposeOperation.None) {
        Ztrmv_N(triangleMode, diag, n, a, aOffset, lda, x, xOffset, incx);
      } else if (transA == TransposeOperation.ConjugateTranspose) {
        Ztrmv_C(triangleMode, diag, n, a, aOffset, lda, x, xOffset, incx);
      } else if (transA == TransposeOperation.Transpose) {
        Ztrmv_T(triangleMode, diag, n, a, aOffset, lda, x, xOffset, incx);
      } else {
        Ztrmv_R(triangleMode, diag, n, a, aOffset, lda, x, xOffset, incx);
      }
    }

    /// <summary>
    /// x = A*x in place. The upper case runs columns forward: column j adds only into x[0..j-1],
    /// and x[j] is read before any later column changes it.
    /// </summary>
    private static void Ztrmv_N(MatrixTriangle triangleMode, MatrixDiagonal diag,
      int n, DoubleComplex[] a, int aOffset, int lda,
      DoubleComplex[] x, int xOffset, int incx) {
      if (triangleMode == MatrixTriangle.Upper) {
        for (int lenX = 0; lenX < n; lenX++) {
          DoubleComplex z1 = x[xOffset + lenX * incx];
          // A zero x[j] contributes nothing to the other entries. With a non-unit diagonal it
          // would be multiplied only to stay zero, so the column is skipped.
          if (z1.IsZero) continue;
          for (int i = 0; i < lenX; i++)
            x[xOffset + i * incx] += z1 * a[aOffset + i + lda * lenX];
          if (diag == MatrixDiagonal.NonUnitDiagonal)
            x[xOffset + lenX * incx] *= a[aOffset + lenX + lda * lenX];
        }
      } else {
        // In the lower case columns run backward. Column j changes only x[j+1..n-1], so x[j] still
        // holds its input value when it is read.
        for (int lenX = n - 1; lenX >= 0; lenX--) {
          DoubleComplex z1 = x[xOffset + lenX * incx];
          if (z1.IsZero) continue;
          for (int i = n - 1; i >= lenX + 1; i--)
            x[xOffset + i * incx] += z1 * a[aOffset + i + lda * lenX];
          if (diag == MatrixDiagonal.NonUnitDiagonal)
            x[xOffset + lenX * incx] *= a[aOffset + lenX + lda * lenX];
        }
      }
    }

    /// <summary>
    /// x = conj(A)*x in place. The loop order and skipping of zeros match Ztrmv_N, with each entry
    /// of A conjugated.
    /// </summary>
    private static void Ztrmv_R(MatrixTriangle triangleMode,
      MatrixDiagonal diag,
      int n, DoubleComplex[] a, int aOffset, int lda,
      DoubleComplex[] x, int xOffset, int incx) {
      if (triangleMode == MatrixTriangle.Upper) {
        for (int lenX = 0; lenX < n; lenX++) {
          DoubleComplex z1 = x[xOffset + lenX * incx];
          if (z1.IsZero) continue;
          for (int i = 0; i < lenX; i++)
            x[xOffset + i * incx] += DoubleComplex.ConjugateMultiply(
              a[aOffset + i + lda * lenX], z1);
          if (diag == MatrixDiagonal.NonUnitDiagonal)
            x[xOffset + lenX * incx] *= a[aOffset + lenX + lda * lenX].Conjugate();
        }
      } else {
        for (int lenX = n - 1; lenX >= 0; lenX--) {
          DoubleComplex z1 = x[xOffset + lenX * incx];
          if (z1.IsZero) continue;
          for (int i = n - 1; i >= lenX + 1; i--)
            x[xOffset + i * incx] += DoubleComplex.ConjugateMultiply(
              a[aOffset + i + lda * lenX], z1);
          if (diag == MatrixDiagonal.NonUnitDiagonal)
            x[xOffset + lenX * incx] *= a[aOffset + lenX + lda * lenX].Conjugate();
        }
      }
    }

    /// <summary>
    /// x = A^T*x in place. Each x[j] becomes the dot product of column j with x. The upper case
    /// runs backward because x[j] needs the untouched x[0..j-1].
    /// </summary>
    private static void Ztrmv_T(MatrixTriangle triangleMode,
      MatrixDiagonal diag,
      int n, DoubleComplex[] a, int aOffset, int lda,
      DoubleComplex[] x, int xOffset, int incx) {
      if (triangleMode == MatrixTriangle.Upper) {
        for (int lenX = n - 1; lenX >= 0; lenX--) {
          DoubleComplex z1 = x[xOffset + lenX * incx];
          if (diag == MatrixDiagonal.NonUnitDiagonal)
            z1 *= a[aOffset + lenX + lda * lenX];
          for (int i = lenX - 1; i >= 0; i--)
            z1 += a[aOffset + i + lda * lenX] * x[xOffset + i * incx];
          x[xOffset + lenX * incx] = z1;
        }
      } else {
        // In the lower case the loop runs forward, so x[j+1..n-1] still hold input values when
        // x[j] is computed.
        for (int lenX = 0; lenX < n; lenX++) {
          DoubleComplex z1 = x[xOffset + lenX * incx];
          if (diag == MatrixDiagonal.NonUnitDiagonal)
            z1 *= a[aOffset + lenX + lda * lenX];
          for (int i = lenX + 1; i < n; i++)
            z1 += a[aOffset + i + lda * lenX] * x[xOffset + i * incx];
          x[xOffset + lenX * incx] = z1;
        }
      }
    }

    /// <summary>
    /// x = A^H*x in place. This is Ztrmv_T with the diagonal and off-diagonal entries of A
    /// conjugated.
    /// </summary>
    private static void Ztrmv_C(MatrixTriangle triangleMode,
      MatrixDiagonal diag,
      int n, DoubleComplex[] a, int aOffset, int lda,
      DoubleComplex[] x, int xOffset, int incx) {
      if (triangleMode == MatrixTriangle.Upper) {
        for (int lenX = n - 1; lenX >= 0; lenX--) {
          DoubleComplex z1 = x[xOffset + lenX * incx];
          if (diag == MatrixDiagonal.NonUnitDiagonal)
            z1 *= a[aOffset + lenX + lda * lenX].Conjugate();
          for (int i = lenX - 1; i >= 0; i--) {
            z1 += DoubleComplex.ConjugateMultiply(
              a[aOffset + i + lda * lenX], x[xOffset + i * incx]);
          }
          x[xOffset + lenX * incx] = z1;
        }
      } else {
        for (int lenX = 0; lenX < n; lenX++) {
          DoubleComplex z1 = x[xOffset + lenX * incx];
          if (diag == MatrixDiagonal.NonUnitDiagonal)
            z1 *= a[aOffset + lenX + lda * lenX].Conjugate();
          for (int i = lenX + 1; i < n; i++) {
            z1 += DoubleComplex.ConjugateMultiply(
              a[aOffset + i + lda * lenX], x[xOffset + i * incx]);
          }
          x[xOffset + lenX * incx] = z1;
        }
      }
    }

    /// <summary>
    /// Solves the triangular system of the form op(A)x = b.
    /// </summary>
    /// <param name="triangleMode">Specifies whether the upper or lower triangle
    /// should be referenced.</param>
    /// <param name="transA">The transpose operation for the matrix.</param>
    /// <param name="diag">Specifies whether the diagonal is treated as unit or
    /// non-unit.</param>
    /// <param name="n">The dimension of the coefficient matrix.</param>
    /// <param name="a">The coefficient matrix.</param>
    /// <param name="aOffset">The starting index of the coeffcient matrix.</param>
    /// <param name="lda">The leading array dimension of the coefficient matrix.</param>
    /// <param name="x">The right-hand side and the target vector.</param>
    /// <param name="xOffset">The starting index of the right-hand side.</param>
    /// <param name="incx">The increment of the right-hand side.</param>
    /// <remarks>On input, the vector <paramref name="x" /> hold the right-hand side of the system.
    /// On exit, the vector <paramref name="x" /> is updated to overwrite the solution of the
    /// system.</remarks>
    public override void Ztrsv(MatrixTriangle triangleMode,
      TransposeOperation transA, MatrixDiagonal diag, int n,
      DoubleComplex[] a, int aOffset, int lda,
      DoubleComplex[] x, int xOffset, int incx) {
      if (n == 0) return;

      // As in Ztrmv, any other transpose value is treated as Conjugate. There is no check on the
      // diagonal, so a zero diagonal entry with NonUnitDiagonal divides by zero in complex
      // arithmetic and no exception is raised here.
      if (transA == TransposeOperation.None) {
        Ztrsv_N(triangleMode, diag, n, a, aOffset, lda, x, xOffset, incx);
      } else if (transA == TransposeOperation.ConjugateTranspose) {
        Ztrsv_C(triangleMode, diag, n, a, aOffset, lda, x, xOffset, incx);
      } else if (transA == TransposeOperation.Transpose) {
        Ztrsv_T(triangleMode, diag, n, a, aOffset, lda, x, xOffset, incx);
      } else {
        Ztrsv_R(triangleMode, diag, n, a, aOffset, lda, x, xOffset, incx);
      }
    }

    /// <summary>
    /// Solves A*x = b in place by column substitution. In the upper case the solve runs from the
    /// last unknown back, because x[n-1] depends only on the diagonal.
    /// </summary>
    static void Ztrsv_N(MatrixTriangle triangleMode, MatrixDiagonal diag,
      int n, DoubleComplex[] a, int aOffset, int lda,
      DoubleComplex[] x, int xOffset, int incx) {
      if (triangleMode == MatrixTriangle.Upper) {
        for (int lenX = n - 1; lenX >= 0; lenX--) {
          DoubleComplex z1 = x[xOffset + lenX * incx];
          // A zero right-hand value stays zero after division and subtracts nothing, so the column
          // is skipped. A zero diagonal entry in such a column is therefore never divided by.
          if (z1.IsZero) continue;
          if (diag == MatrixDiagonal.NonUnitDiagonal)
            x[xOffset + lenX * incx] = z1 /=
              a[aOffset + lenX + lda * lenX];
          for (int i = lenX - 1; i >= 0; i--)
            x[xOffset + i * incx] -=
              z1 * a[aOffset + i + lda * lenX];
        }
      } else {
        // In the lower case the solve runs forward: x[0] is solved first, and each solved entry is
        // eliminated from the rows below it.
        for (int lenX = 0; lenX < n; lenX++) {
          DoubleComplex z1 = x[xOffset + lenX * incx];
          if (z1.IsZero) continue;
          if (diag == MatrixDiagonal.NonUnitDiagonal)
            x[xOffset + lenX * incx] = z1 /=
              a[aOffset + lenX + lda * lenX];
          for (int i = lenX + 1; i < n; i++)
            x[xOffset + i * incx] -=
              z1 * a[aOffset + i + lda * lenX];
        }
      }
    }

    /// <summary>
    /// Solves conj(A)*x = b. This follows Ztrsv_N with every entry of A conjugated.
    /// </summary>
    static void Ztrsv_R(MatrixTriangle triangleMode, MatrixDiagonal diag,
      int n, DoubleComplex[] a, int aOffset, int lda,
      DoubleComplex[] x, int xOffset, int incx) {
      if (triangleMode == MatrixTriangle.Upper) {
        for (int lenX = n - 1; lenX >= 0; lenX--) {
          DoubleComplex z1 = x[xOffset + lenX * incx];
          if (z1.IsZero) continue;
          if (diag == MatrixDiagonal.NonUnitDiagonal)
            x[xOffset + lenX * incx] = z1 /=
              a[aOffset + lenX + lda * lenX].Conjugate();
          for (int i = lenX - 1; i >= 0; i--)
            x[xOffset + i * incx] -= DoubleComplex.ConjugateMultiply(
              a[aOffset + i + lda * lenX], z1);
        }
      } else {
        for (int lenX = 0; lenX < n; lenX++) {
          DoubleComplex z1 = x[xOffset + lenX * incx];
          if (z1.IsZero) continue;
          if (diag == MatrixDiagonal.NonUnitDiagonal)
            x[xOffset + lenX * incx] = z1 /=
              a[aOffset + lenX + lda * lenX].Conjugate();
          for (int i = lenX + 1; i < n; i++)
            x[xOffset + i * incx] -= DoubleComplex.ConjugateMultiply(
              a[aOffset + i + lda * lenX], z1);
        }
      }
    }

    /// <summary>
    /// Solves A^T*x = b by dot products. In the upper case the solve runs forward, since row j of
    /// A^T refers only to x[0..j-1], which are already solved.
    /// </summary>
    static void Ztrsv_T(MatrixTriangle triangleMode, MatrixDiagonal diag,
      int n, DoubleComplex[] a, int aOffset, int lda,
      DoubleComplex[] x, int xOffset, int incx) {
      if (triangleMode == MatrixTriangle.Upper) {
        for (int lenX = 0; lenX < n; lenX++) {
          DoubleComplex z1 = x[xOffset + lenX * incx];
          for (int i = 0; i < lenX; i++)
            z1 -= a[aOffset + i + lda * lenX] * x[xOffset + i * incx];
          // The diagonal division comes after all subtractions, unlike the column form, because z1
          // must first hold the full residual.
          if (diag == MatrixDiagonal.NonUnitDiagonal)
            z1 /= a[aOffset + lenX + lda * lenX];
          x[xOffset + lenX * incx] = z1;
        }
      } else {
        // In the lower case the solve runs backward, because x[j] needs the already solved
        // x[j+1..n-1].
        for (int lenX = n - 1; lenX >= 0; lenX--) {
          DoubleComplex z1 = x[xOffset + lenX * incx];
          for (int i = n - 1; i > lenX; i--)
            z1 -= a[aOffset + i + lda * lenX] * x[xOffset + i * incx];
          if (diag == MatrixDiagonal.NonUnitDiagonal)
            z1 /= a[aOffset + lenX + lda * lenX];
          x[xOffset + lenX * incx] = z1;
        }
      }
    }

    /// <summary>
    /// Solves A^H*x = b. This matches Ztrsv_T with conjugated entries, including the diagonal.
    /// </summary>
    static void Ztrsv_C(MatrixTriangle triangleMode, MatrixDiagonal diag,
      int n, DoubleComplex[] a, int aOffset, int lda,
      DoubleComplex[] x, int xOffset, int incx) {
      if (triangleMode == MatrixTriangle.Upper) {
        for (int lenX = 0; lenX < n; lenX++) {
          DoubleComplex z1 = x[xOffset + lenX * incx];
          for (int i = 0; i < lenX; i++)
            z1 -= DoubleComplex.ConjugateMultiply(
              a[aOffset + i + lda * lenX], x[xOffset + i * incx]);
          if (diag == MatrixDiagonal.NonUnitDiagonal)
            z1 /= a[aOffset + lenX + lda * lenX].Conjugate();
          x[xOffset + lenX * incx] = z1;
        }
      } else {
        for (int lenX = n - 1; lenX >= 0; lenX--) {
          DoubleComplex z1 = x[xOffset + lenX * incx];
          for (int i = n - 1; i > lenX; i--)
            z1 -= DoubleComplex.ConjugateMultiply(
              a[aOffset + i + lda * lenX], x[xOffset + i * incx]);
          if (diag == MatrixDiagonal.NonUnitDiagonal)
            z1 /= a[aOffset + lenX + lda * lenX].Conjugate();
          x[xOffset + lenX * incx] = z1;
        }
      }
    }

    /// <summary>
    /// Performs the matrix-vector product y = alpha*A*x + beta*y where the matrix A
    /// is hermitian.
    /// </summary>
    /// <param name="triangleMode">Specifies whether the upper or lower
    /// triangle should be used.</param>
    /// <param name="n">The size of the matrix.</param>
    /// <param name="alpha">The scaling parameter alpha.</param>
    /// <param name="a">The matrix.</param>
    /// <param name="aOffset">The starting index of the matrix.</param>
    /// <param name="lda">The leading array dimension of the matrix.</param>
    /// <param name="x">The vector multiplied with the matrix.</param>
    /// <param name="xOffset">The starting index of the vector.</param>
    /// <param name="incx">The increment of the vector.</param>
    /// <param name="beta">The scaling parameter beta.</param>
    /// <param name="y">The updated vector.</param>
    /// <param name="yOffset">The starting index of the updated vector.</param>
    /// <param name="incy">The increment of the updated vector.</param>
    public override void Zhemv(MatrixTriangle triangleMode, int n,
      DoubleComplex alpha, DoubleComplex[] a, int aOffset, int lda,
      DoubleComplex[] x, int xOffset, int incx, DoubleComplex beta,
      DoubleComplex[] y, int yOffset, int incy) {
      // y is read and scaled only when needed. When alpha is zero, A and x are never touched.
      if (n == 0 || (alpha == 0.0 && beta == 1.0)) return;

      blas_level1.Zscal(n, beta, y, yOffset, incy);

      if (alpha == 0.0) return;

      // Only the chosen triangle of A is read. The other triangle is taken to be the conjugate
      // transpose of the stored one. Each stored off-diagonal entry a[i,j] is used twice: once as
      // itself for y[i], and once conjugated into temp2 for y[j].
      if (triangleMode == MatrixTriangle.Upper) {
        for (int j = 0; j < n; j++) {
          DoubleComplex temp1 = alpha * x[xOffset + j * incx];
          DoubleComplex temp2 = DoubleComplex.Zero;
          for (int i = 0; i < j; i++) {
            y[yOffset + i * incy] += temp1 * a[aOffset + i + lda * j];
            temp2 += DoubleComplex.ConjugateMultiply(
              a[aOffset + i + lda * j], x[xOffset + i * incx]);
          }
          // Only the real part of the diagonal is used, since a Hermitian diagonal is real. Any
          // imaginary part stored there is ignored.
          y[yOffset + j * incy] += temp1 * a[aOffset + j + lda * j].Re +
            alpha * temp2;
        }
      } else {
        for (int j = 0; j < n; j++) {
          DoubleComplex temp1 = alpha * x[xOffset + j * incx];
          DoubleComplex temp2 = DoubleComplex.Zero;
          y[yOffset + j * incy] += temp1 * a[aOffset + j + lda * j].Re;
          for (int i = j + 1; i < n; i++) {
            y[yOffset + i * incy] += temp1 * a[aOffset + i + lda * j];
            temp2 += DoubleComplex.ConjugateMultiply(
              a[aOffset + i + lda * j], x[xOffset + i * incx]);
          }
          y[yOffset + j * incy] += alpha * temp2;
        }
      }
    }

    /// <summary>
    /// Performs the rank-1 update of a general matrix.
    /// </summary>
    /// <param name="m">The number of rows of <paramref name="a"/>.</param>
    /// <param name="n">The number of columns of <paramref name="a"/>.</param>
    /// <param name="alpha">The value of the scaling parameter.</param>
    /// <param name="x">The source vector.</param>
    /// <param name="xOffset">The starting index of the source vector.</param>
    /// <param name="incx">The increment of the source vector.</param>
    /// <param name="y">The target vector.</param>
    /// <param name="yOffset">The starting index of the target vector.</param>
    /// <param name="incy">The increment of the target vector.</param>
    /// <param name="a">The target matrix.</param>
    /// <param name="aOffset">The starting index of the target matrix.</param>
    /// <param name="lda">The leading array dimension of the target matrix.</param>
    public override void Zgeru(int m, int n, DoubleComplex alpha,
      DoubleComplex[] x, int xOffset, int incx,
      DoubleComplex[] y, int yOffset, int incy,
      DoubleComplex[] a, int aOffset, int lda) {
      // When alpha is zero, A stays unchanged and x and y are not read.
      if ((m == 0 || n == 0) || alpha == 0.0) return;

      // A += alpha*x*y^T, with y left unconjugated. Alpha is folded into each y[j] once, so the
      // inner loop does one multiplication per entry.
      for (int j = 0; j < n; j++) {
        DoubleComplex temp0 = y[yOffset + j * incy];
        DoubleComplex temp1 = new DoubleComplex(
          alpha.Re * temp0.Re - alpha.Im * temp0.Im,
          alpha.Im * temp0.Re + alpha.Re * temp0.Im);
        for (int i = 0; i < m; i++) {
          a[aOffset + j * lda + i] += x[xOffset + i * incx] * temp1;
        }
      }
    }

    /// <summary>
    /// Performs the rank-1 update of a general matrix.
    /// </summary>
    /// <param name="m">The number of rows of <paramref name="a"/>.</param>
    /// <param name="n">The number of columns of <paramref name="a"/>.</param>
    /// <param name="alpha">The value of the scaling parameter.</param>
    /// <param name="x">The source vector.</param>
    /// <param name="xOffset">The starting index of the source vector.</param>
    /// <param name="incx">The increment of the source vector.</param>
    /// <param name="y">The target vector.</param>
    /// <param name="yOffset">The starting index of the target vector.</param>
    /// <param name="incy">The increment of the target vector.</param>
    /// <param name="a">The target matrix.</param>
    /// <param name="aOffset">The starting index of the target matrix.</param>
    /// <param name="lda">The leading array dimension of the target matrix.</param>
    public override void Zgerc(int m, int n, DoubleComplex alpha,
      DoubleComplex[] x, int xOffset, int incx,
      DoubleComplex[] y, int yOffset, int incy,
      DoubleComplex[] a, int aOffset, int lda) {
      // A += alpha*x*y^H. Like Zgeru, it returns early with A unchanged when m, n or alpha is
      // zero.
      if ((m == 0 || n == 0) || alpha == 0.0) return;

      for (int j = 0; j < n; j++) {
        DoubleComplex temp0 = y[yOffset + j * incy];
        // This is alpha times conj(y[j]), written out. For example, alpha = 2i and y[j] = 3+4i
        // give 0+8 = 8 real and 6-0 = 6 imaginary, which equals 2i*(3-4i) = 8+6i.
        DoubleComplex temp1 = new DoubleComplex(
          alpha.Re * temp0.Re + alpha.Im * temp0.Im,
          alpha.Im * temp0.Re - alpha.Re * temp0.Im);
        for (int i = 0; i < m; i++) {
          a[aOffset + j * lda + i] += x[xOffset + i * incx] * temp1;
        }
      }
    }

    /// <summary>
    /// Performs the hermitian rank-1 update of a matrix.
    /// </summary>
    /// <param name="triangleMode">Specifies whether the upper or lower
    /// triangle of the matrix should be used.</param>
    /// <param name="n">The order of the matrix.</param>
    /// <param name="alpha">The value of the scaling parameter.</param>
    /// <param name="x">The source vector.</param>
    /// <param name="xOffset">The starting index of the source vector.</param>
    /// <param name="incx">The increment of the source vector.</param>
    /// <param name="a">The target matrix.</param>
    /// <param name="aOffset">The starting index of the target matrix.</param>
    /// <param name="lda">The leading array dimension of the target matrix.</param>
    public override void Zher(MatrixTriangle triangleMode, int n, double alpha,
      DoubleComplex[] x, int xOffset, int incx,
      DoubleComplex[] a, int aOffset, int lda) {
      // Alpha is real here, and with alpha zero the matrix is left unchanged.
      if (n == 0 || alpha == 0.0) return;

      // Only the chosen triangle and the diagonal are written. The other triangle of A is never
      // touched.
      if (triangleMode == MatrixTriangle.Upper) {
        for (int j = 0; j < n; j++) {
          DoubleComplex temp0 = x[xOffset + j * incx];
          // A zero x[j] adds nothing to column j, so the column is skipped.
          if (temp0 != DoubleComplex.Zero) {
            DoubleComplex temp1 = DoubleComplex.ConjugateMultiply(
              temp0, (DoubleComplex)alpha);
            for (int i = 0; i < j; i++) {
              a[aOffset + i + lda * j] += x[xOffset + i * incx] * temp1;
            }
            // The diagonal gets x[j] times temp1.
            a[aOffset + j + lda * j] += temp0 * temp1;
          }
        }
      } else {
        for (int j = 0; j < n; j++) {
          DoubleComplex temp0 = x[xOffset + j * incx];
          if (temp0 != DoubleComplex.Zero) {
            DoubleComplex temp1 = DoubleComplex.ConjugateMultiply(
              temp0, (DoubleComplex)alpha);
            for (int i = j + 1; i < n; i++) {
              a[aOffset + i + lda * j] += x[xOffset + i * incx] * temp1;
            }
            a[aOffset + j + lda * j] += temp0 * temp1;
          }
        }
      }
    }

    /// <summary>
    /// Performs the hermitian rank-2 update of a matrix.
    /// </summary>
    /// <param name="triangleMode">Specifies whether the upper or lower
    /// triangle of the matrix should be used.</param>
    /// <param name="n">The order of the matrix.</param>
    /// <param name="alpha">The value of the scaling parameter.</param>
    /// <param name="x">The source vector.</param>
    /// <param name="xOffset">The starting index of the source vector.</param>
    /// <param name="incx">The increment of the source vector.</param>
    /// <param name="y">The second source vector.</param>
    /// <param name="yOffset">The starting index of the second source vector.</param>
    /// <param name="incy">The increment of the second source vector.</param>
    /// <param name="a">The target matrix.</param>
    /// <param name="aOffset">The starting index of the target matrix.</param>
    /// <param name="lda">The leading array dimension of the target matrix.</param>
    public override void Zher2(MatrixTriangle triangleMode, int n, DoubleComplex alpha,
      DoubleComplex[] x, int xOffset, int incx,
      DoubleComplex[] y, int yOffset, int incy,
      DoubleComplex[] a, int aOffset, int lda) {
      // When alpha is zero, A is left unchanged and neither vector is read.
      if (n == 0 || alpha == 0.0) return;

      // Only the chosen triangle and the diagonal are updated. A column is skipped only when both
      // x[j] and y[j] are zero, since either one alone contributes.
      if (triangleMode == MatrixTriangle.Upper) {
        for (int j = 0; j < n; j++) {
          DoubleComplex temp0 = x[xOffset + j * incx];
          DoubleComplex temp1 = y[yOffset + j * incy];
          if (temp0 != DoubleComplex.Zero || temp1 != DoubleComplex.Zero) {
            DoubleComplex temp2 = DoubleComplex.ConjugateMultiply(
              temp1, alpha);
            DoubleComplex temp3 = DoubleComplex.Conjugate(
              alpha * temp0);
            for (int i = 0; i < j; i++) {
              a[aOffset + i + lda * j] += x[xOffset + i * incx] * temp2 +
                y[yOffset + i * incy] * temp3;
            }
            // The diagonal gets x[j]*temp2 + y[j]*temp3, built from the same factors as the
            // off-diagonal entries of column j.
            a[aOffset + j + lda * j] += temp0 * temp2 + temp1 * temp3;
          }
        }
      } else {
        for (int j = 0; j < n; j++) {
          DoubleComplex temp0 = x[xOffset + j * incx];
          DoubleComplex temp1 = y[yOffset + j * incy];
          if (temp0 != DoubleComplex.Zero || temp1 != DoubleComplex.Zero) {
            DoubleComplex temp2 = DoubleComplex.ConjugateMultiply(
              temp1, alpha);
            DoubleComplex temp3 = DoubleComplex.Conjugate(
              alpha * temp0);
            for (int i = j + 1; i < n; i++) {
              a[aOffset + i + lda * j] += x[xOffset + i * incx] * temp2 +
                y[yOffset + i * incy] * temp3;
            }
            a[aOffset + j + lda * j] += temp0 * temp2 + temp1 * temp3;
          }
        }
      }
    }
  }
}
