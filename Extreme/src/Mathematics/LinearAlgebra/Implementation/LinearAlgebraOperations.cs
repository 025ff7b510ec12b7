#region Using directives

using System;

using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Implementation;
using Extreme.Mathematics.LinearAlgebra;

#endregion // Using directives

namespace Extreme.Mathematics.LinearAlgebra.Implementation {
  public partial class ManagedLinearAlgebraOperations : Extreme.Mathematics.Implementation.LinearAlgebraOperations<double, DoubleComplex>,
    ILinearAlgebraOperations<double>, ILinearAlgebraOperations<DoubleComplex>, IImplementation, IParallelized {

    #region BLAS Level 3

    /// <summary>
    /// Performs a hermitian rank k update of a complex matrix.
    /// </summary>
    /// <param name="triangle">
    /// Indicates whether the matrix <paramref name="c"/> is stored in its upper or lower triangle.
    /// </param>
    /// <param name="trans">
    /// Indicates how to transpose the matrix <paramref name="a"/>.
    /// </param>
    /// <param name="n">
    /// The order of the matrix <paramref name="c"/>. Also the number of rows in the
    /// matrix <paramref name="a"/> if <paramref name="trans"/> is <see cref="TransposeOperation.None"/>.
    /// </param>
    /// <param name="k">
    /// The number of columns in the matrix <paramref name="a"/> if
    /// <paramref name="trans"/> is <see cref="TransposeOperation.None"/>,
    /// and the number of rows otherwise.
    /// </param>
    /// <param name="alpha">
    /// The scalar <em>α</em>.
    /// </param>
    /// <param name="a">
    /// The matrix *A*.
    /// </param>
    /// <param name="beta">
    /// The scalar <em>β</em>.
    /// </param>
    /// <param name="c">
    /// The matrix *C*.
    /// </param>
    /// <remarks>
    /// The matrix *C* must be an *n* &#215; *n* hermitian matrix, of which only the
    /// upper or lower triangle is stored.
    /// </remarks>
    /// <example>
    /// The following code updates the matrix *C* using the update formula:
    /// 
    /// *C* &#160; &#8592; &#160; &#945;*A*<sup>H</sup>*A* &#160; + &#160; &#946;*C*
    /// 
    /// where *α* is a scalar. The matrix is assumed to be stored in its upper
    /// triangle.
    /// <code>
    ///   var A = Matrix&lt;complex&gt;.Create(k, n);
    ///   var C = Matrix&lt;complex&gt;.Create(n, n);
    ///   ... // Initialization code
    ///   ops.HermitianRankUpdate(MatrixTriangle.Upper, TransposeOperation.ConjugateTranspose, n, k, 1, A, 1, C);
    /// </code>
    /// </example>
    public override void HermitianRankUpdate(MatrixTriangle triangle,
      TransposeOperation trans, int n, int k, double alpha,
      Array2D<DoubleComplex> a, double beta, Array2D<DoubleComplex> c) {

      DoubleComplex temp = DoubleComplex.Zero;
      double sum = 0.0;
      int i = 0;
      int info = 0;
      int j = 0;
      int l = 0;
      int nrowa = 0;
      bool upper = false;
      int lda = a.LeadingDimension;
      int ldc = c.LeadingDimension;
      Array1D<DoubleComplex> cj;
      ArraySlice<DoubleComplex> aRowJ;
      Array1D<DoubleComplex> al;
      Array1D<DoubleComplex> aj;
      Array1D<DoubleComplex> ai;

      // A has n rows without transposition and k rows when it is conjugate-transposed. Its leading
      // dimension is checked against that row count.
      if ( trans == TransposeOperation.None ) nrowa = n;
      else nrowa = k;

      upper = (triangle == MatrixTriangle.Upper);

      info = 0;
      // Arguments are checked in order, and only the first failure is reported. The info code is
      // the position of the bad argument in the ZHERK argument list: triangle 1, trans 2, n 3, k
      // 4, lda 7, ldc 10.
      if (!(upper || triangle == MatrixTriangle.Lower)) info = 1;
      else { 
        // Only no transposition and conjugate transposition are accepted. A plain transpose would
        // not yield a Hermitian result.
        if (!(trans == TransposeOperation.None || trans == TransposeOperation.ConjugateTranspose)) info = 2;
        else { 
          if (!(n >= 0)) info = 3;
          else { 
            if (!(k >= 0)) info = 4;
            else { 
              // The leading dimension must be at least one even when the row count is zero. For
              // example, nrowa = 0 still needs lda >= 1.
              if (!(lda >= Math.Max(1, nrowa))) info = 7;
              else { 
                if (!(ldc >= Math.Max(1, n))) info = 10;
              }
            }
          }
        }
      }
      if (info != 0) { 
        ManagedLapack.ThrowLapackError("ZHERK ", info);
      } else { 
        // Return early when C would come out unchanged: it is empty, or the product term vanishes
        // (alpha zero or k zero) and beta is one. When k is zero and beta is not one, the method
        // still goes on to scale C.
        if (n == 0 || ((alpha == 0.0 || k == 0) && beta == 1.0)) return;
        if (alpha == 0.0) { 
          if (upper) { 
            if (beta == 0.0) { 
              for(j = 0; j < n; j++) { 
                cj = c.Column(j);
                for(i = 0; i <= j; i++) { 
                  // Writing zeros, instead of scaling by beta, makes sure whatever C held before,
                  // NaN included, does not survive.
                  cj[i] = new DoubleComplex(0.0);
                }
              }
            } else { 
              for(j = 0; j < n; j++) { 
                cj = c.Column(j);
                // Upper storage: scale the j entries above the diagonal by beta first, then scale
                // only the real part of the diagonal.
                ArrayKernels.O(j, (DoubleComplex)beta, cj);
                c[j, j] = new DoubleComplex(beta * c[j, j].Re);
              }
            }
          } else { 
            if (beta == 0.0) { 
              for(j = 0; j < n; j++) { 
                cj = c.Column(j);
                for(i = j; i < n; i++) { 
                  cj[i] = new DoubleComplex(0.0);
                }
              }
            } else { 
              for(j = 0; j < n; j++) { 
                cj = c.Column(j);
                c[j, j] = new DoubleComplex(beta * c[j, j].Re);
                // Lower storage: scale the diagonal first, then the n-j-1 entries below it. With j
                // = n-1 the count is zero.
                ArrayKernels.O(n - j - 1, (DoubleComplex)beta, cj.From(j + 1));
              }
            }
          }
        } else { 
          if (trans == TransposeOperation.None) { 
            if (upper) { 
              for(j = 0; j < n; j++) { 
                cj = c.Column(j);
                aRowJ = a.Row(j);
                if (beta == 0.0) { 
                  for(i = 0; i <= j; i++) { 
                    cj[i] = new DoubleComplex(0.0);
                  }
                } else { 
                  // The diagonal of a Hermitian matrix must be real. Even when beta is one, the
                  // imaginary part of C[j,j] is dropped here so that the later updates build on a
                  // real diagonal.
                  if (beta != 1.0) { 
                    ArrayKernels.O(j, (DoubleComplex)beta, cj);
                    c[j, j] = new DoubleComplex(beta * c[j, j].Re);
                  } else c[j, j] = new DoubleComplex(c[j, j].Re);
                }
                for(l = 0; l < k; l++) { 
                  al = a.Column(l);
                  // Zero entries of row j of A are skipped, because they add nothing to column j
                  // of C.
                  if (aRowJ[l] != new DoubleComplex(0.0)) { 
                    // temp is alpha times the conjugate of A[j,l]. Multiplying column l of A by it
                    // gives that column's share of the product with A's conjugate transpose in
                    // column j of C.
                    temp = Extreme.Mathematics.Generic.DoubleComplexOperations.Multiply((DoubleComplex)(double)alpha, DoubleComplex.Conjugate(aRowJ[l]));
                    ArrayKernels.O(j, cj, temp, al);
                    // Only the real part is added on the diagonal. This keeps C[j,j] real even
                    // when rounding leaves a tiny imaginary part in the product.
                    cj[j] = new DoubleComplex(
                      cj[j].Re + Extreme.Mathematics.Generic.DoubleComplexOperations.Multiply(temp, a[j, l]).Re);
                  }
                }
              }
            } else { 
              for(j = 0; j < n; j++) { 
                cj = c.Column(j);
                aRowJ = a.Row(j);
                if (beta == 0.0) { 
                  for(i = j; i < n; i++) { 
                    cj[i] = new DoubleComplex(0.0);
                  }
                } else { 
                  if (beta != 1.0) { 
                    c[j, j] = new DoubleComplex(beta * c[j, j].Re);
                    ArrayKernels.O(n - j - 1, (DoubleComplex)beta, cj.From(j + 1));
                  } else c[j, j] = new DoubleComplex(c[j, j].Re);
                }
                for(l = 0; l < k; l++) { 
                  al = a.Column(l);
                  if (aRowJ[l] != new DoubleComplex(0.0)) { 
                    temp = Extreme.Mathematics.Generic.DoubleComplexOperations.Multiply((DoubleComplex)(double)alpha, DoubleComplex.Conjugate(aRowJ[l]));
                    // In the lower triangle the diagonal is updated before the entries below it.
                    // The rows below start at j+1, so they never touch the diagonal.
                    cj[j] = new DoubleComplex(
                      cj[j].Re + Extreme.Mathematics.Generic.DoubleComplexOperations.Multiply(temp, aRowJ[l]).Re);
                    ArrayKernels.O(n - j - 1, cj.From(j + 1), temp, al.From(j + 1));
                  }
                }
              }
            }
          } else { 
            if (upper) { 
              for(j = 0; j < n; j++) { 
                aj = a.Column(j);
                cj = c.Column(j);
                for(i = 0; i < j; i++) { 
                  ai = a.Column(i);
                  temp = new DoubleComplex(0.0);
                  temp += ArrayKernels.Z(k, ai, aj);
                  // When beta is zero, the old C[i,j] is never read. Any NaN or infinity left in C
                  // is therefore overwritten rather than carried into the result.
                  if (beta == 0.0) cj[i] = Extreme.Mathematics.Generic.DoubleComplexOperations.Multiply((DoubleComplex)(double)alpha, temp);
                  else cj[i] = Extreme.Mathematics.Generic.DoubleComplexOperations.Add(Extreme.Mathematics.Generic.DoubleComplexOperations.Multiply((DoubleComplex)(double)alpha, temp), Extreme.Mathematics.Generic.DoubleComplexOperations.Multiply((DoubleComplex)(double)beta, cj[i]));
                }
                // In this branch the diagonal is the sum of squared magnitudes of column j of A,
                // which is exactly real. For example, a column holding 3+4i and 0 gives 25.
                sum = 0.0;
                for(l = 0; l < k; l++) { 
                  sum += aj[l].MagnitudeSquared;
                }
                if (beta == 0.0) c[j, j] = new DoubleComplex(alpha * sum);
                else c[j, j] = new DoubleComplex(alpha * sum + beta * c[j, j].Re);
              }
            } else { 
              for(j = 0; j < n; j++) { 
                aj = a.Column(j);
                cj = c.Column(j);
                sum = 0.0;
                for(l = 0; l < k; l++) { 
                  sum += aj[l].MagnitudeSquared;
                }
                if (beta == 0.0) c[j, j] = new DoubleComplex(alpha * sum);
                else c[j, j] = new DoubleComplex(alpha * sum + beta * c[j, j].Re);
                for(i = j + 1; i < n; i++) { 
                  ai = a.Column(i);
                  temp = new DoubleComplex(0.0);
                  temp += ArrayKernels.Z(k, ai, aj);
                  if (beta == 0.0) cj[i] = Extreme.Mathematics.Generic.DoubleComplexOperations.Multiply((DoubleComplex)(double)alpha, temp);
                  else cj[i] = Extreme.Mathematics.Generic.DoubleComplexOperations.Add(Extreme.Mathematics.Generic.DoubleComplexOperations.Multiply((DoubleComplex)(double)alpha, temp), Extreme.Mathematics.Generic.DoubleComplexOperations.Multiply((DoubleComplex)(double)beta, cj[i]));
                }
              }
            }
          }
        }
      }
    }

    /// <summary>
    /// Performs a second rank k update of a complex Hermitian matrix.
    /// </summary>
    /// <param name="triangle">
    /// Indicates whether the matrix <paramref name="c"/> is stored in its upper or lower triangle.
    /// </param>
    /// <param name="trans">
    /// Indicates how to transpose the matrices in the update formula.
    /// </param>
    /// <param name="n">
    /// The order of the matrix <paramref name="c"/>. Also the number of rows in the matrices
    /// <paramref name="a"/> and <paramref name="b"/> if <paramref name="trans"/> is <see cref="TransposeOperation.None"/>.
    /// </param>
    /// <param name="k">
    /// The number of columns in the matrices <paramref name="a"/> and <paramref name="b"/>
    /// if <paramref name="trans"/> is <see cref="TransposeOperation.None"/>, and the
    /// number of rows otherwise.
    /// </param>
    /// <param name="alpha">
    /// The scalar <em>α</em>.
    /// </param>
    /// <param name="a">
    /// The matrix *A*.
    /// </param>
    /// <param name="b">
    /// The matrix *B*.
    /// </param>
    /// <param name="beta">
    /// The scalar <em>β</em>.
    /// </param>
    /// <param name="c">
    /// The matrix *C*.
    /// </param>
    /// <remarks>
    /// The matrix *C* must be an *n* &#215; *n* hermitian matrix, of which only the
    /// upper or lower triangle is stored.
    /// </remarks>
    /// <example>
    /// The following code updates the matrix *C* using the update formula:
    /// 
    /// *C* &#160; &#8592; &#160; *α*(*A*<sup>H</sup>*B* + *B*<sup>H</sup>*A*) &#160; + &#160; *β*C*
    /// 
    /// where *α* is a scalar. The matrix is assumed to be stored in its upper
    /// triangle.
    /// <code>
    ///   var A = Matrix&lt;complex&gt;.Create(k, n);
    ///   var B = Matrix&lt;complex&gt;.Create(k, n);
    ///   var C = Matrix&lt;complex&gt;.Create(n, n);
    ///   ... // Initialization code
    ///   ops.HermitianRankUpdate(MatrixTriangle.Upper, TransposeOperation.ConjugateTranspose,
    ///     n, k, 1, A, B, 1, C);
    /// </code>
    /// </example>
    public override void HermitianRankUpdate(MatrixTriangle triangle, TransposeOperation trans,
     int n, int k, DoubleComplex alpha, Array2D<DoubleComplex> a, Array2D<DoubleComplex> b,
     double beta, Array2D<DoubleComplex> c) {

      DoubleComplex temp1 = DoubleComplex.Zero;
      DoubleComplex temp2 = DoubleComplex.Zero;
      int i = 0;
      int info = 0;
      int j = 0;
      int l = 0;
      int nrowa = 0;
      bool upper = false;
      int lda = a.LeadingDimension;
      int ldb = b.LeadingDimension;
      int ldc = c.LeadingDimension;
      Array1D<DoubleComplex> cj;
      ArraySlice<DoubleComplex> aRowJ;
      ArraySlice<DoubleComplex> bRowJ;
      Array1D<DoubleComplex> al;
      Array1D<DoubleComplex> bl;
      double im1;
      double im2;
      Array1D<DoubleComplex> bj;
      Array1D<DoubleComplex> aj;
      Array1D<DoubleComplex> ai;
      Array1D<DoubleComplex> bi;

      if ( trans == TransposeOperation.None ) nrowa = n;
      else nrowa = k;

      upper = (triangle == MatrixTriangle.Upper);

      info = 0;
      // Same ordered checks as the rank-k update, with ZHER2K positions: b's leading dimension is
      // argument 9 and c's is argument 12.
      if (!(upper || triangle == MatrixTriangle.Lower)) info = 1;
      else { 
        if (!(trans == TransposeOperation.None || trans == TransposeOperation.ConjugateTranspose)) info = 2;
        else { 
          if (!(n >= 0)) info = 3;
          else { 
            if (!(k >= 0)) info = 4;
            else { 
              if (!(lda >= Math.Max(1, nrowa))) info = 7;
              else { 
                if (!(ldb >= Math.Max(1, nrowa))) info = 9;
                else { 
                  if (!(ldc >= Math.Max(1, n))) info = 12;
                }
              }
            }
          }
        }
      }
      if (info != 0) { 
        ManagedLapack.ThrowLapackError("ZHER2K", info);
      } else { 
        // Return early when C is unchanged: it is empty, or alpha is the complex zero or k is zero
        // while beta is one.
        if (n == 0 || ((alpha == DoubleComplex.Zero || k == 0) && beta == 1.0)) return;

        #region Scaling when alpha is zero

        if (alpha == DoubleComplex.Zero) { 
          if (upper) { 
            // Beta is a real scalar, so comparing it with the real part of zero amounts to testing
            // beta == 0.
            if (beta == DoubleComplex.Zero.Re) { 
              for(j = 0; j < n; j++) { 
                cj = c.Column(j);
                // Clear the j+1 entries of column j from the top down to and including the
                // diagonal.
                ArrayKernels.O<DoubleComplex>(j + 1, DoubleComplex.Zero, cj);
              }
            } else { 
              for(j = 0; j < n; j++) { 
                cj = c.Column(j);
                ArrayKernels.O(j, (DoubleComplex)beta, cj);
                c[j, j] = new DoubleComplex(beta * c[j, j].Re);
              }
            }
          } else { 
            if (beta == DoubleComplex.Zero.Re) { 
              for(j = 0; j < n; j++) { 
                cj = c.Column(j);
                // Clear the n-j entries of column j from the diagonal down.
                ArrayKernels.O<DoubleComplex>(n - j, DoubleComplex.Zero, cj.From(j));
              }
            } else { 
              for(j = 0; j < n; j++) { 
                cj = c.Column(j);
                c[j, j] = new DoubleComplex(beta * c[j, j].Re);
                ArrayKernels.O(n - j - 1, (DoubleComplex)beta, cj.From(j + 1));
              }
            }
          }
        } else { 

          #endregion
          
          if (trans == TransposeOperation.None) { 
            if (upper) { 
              for(j = 0; j < n; j++) { 
                cj = c.Column(j);
                aRowJ = a.Row(j);
                bRowJ = b.Row(j);
                if (beta == DoubleComplex.Zero.Re) ArrayKernels.O<DoubleComplex>(j + 1, DoubleComplex.Zero, cj);
                else { 
                  if (beta != 1.0) { 
                    ArrayKernels.O(j, (DoubleComplex)beta, cj);
                    c[j, j] = new DoubleComplex(beta * c[j, j].Re);
                  } else c[j, j] = new DoubleComplex(c[j, j].Re);
                }
                for(l = 0; l < k; l++) { 
                  al = a.Column(l);
                  bl = b.Column(l);
                  // A step is skipped only when both A[j,l] and B[j,l] are zero, since then
                  // neither product contributes to column j.
                  if (aRowJ[l] != DoubleComplex.Zero || bRowJ[l] != DoubleComplex.Zero) { 
                    temp1 = DoubleComplex.ConjugateMultiply(bRowJ[l], alpha);
                    // temp2 is the conjugate of alpha times A[j,l]. Together with temp1, it gives
                    // both halves of the update, alpha A B^H + conj(alpha) B A^H, for column j.
                    temp2 = DoubleComplex.Conjugate(Extreme.Mathematics.Generic.DoubleComplexOperations.Multiply(alpha, aRowJ[l]));
                    for(i = 0; i < j; i++) { 
                      // The real and imaginary parts are summed separately. The out parameters
                      // return the imaginary parts of the two products.
                      cj[i] = new DoubleComplex(cj[i].Re + 
                        Extreme.Mathematics.Generic.DoubleComplexOperations.Multiply(al[i], temp1, out im1) + 
                        Extreme.Mathematics.Generic.DoubleComplexOperations.Multiply(bl[i], temp2, out im2),
                        cj[i].Im + im1 + im2);
                    }
                    // On the diagonal the two halves are conjugates of each other, so their sum is
                    // real. Only the real part is kept.
                    cj[j] = new DoubleComplex(
                      cj[j].Re + 
                      Extreme.Mathematics.Generic.DoubleComplexOperations.Add(
                      Extreme.Mathematics.Generic.DoubleComplexOperations.Multiply(aRowJ[l], temp1), Extreme.Mathematics.Generic.DoubleComplexOperations.Multiply(bRowJ[l], temp2)).Re);
                  }
                }
              }
            } else { 
              for(j = 0; j < n; j++) { 
                cj = c.Column(j);
                aRowJ = a.Row(j);
                bRowJ = b.Row(j);
                if (beta == DoubleComplex.Zero.Re) ArrayKernels.O<DoubleComplex>(n - j, DoubleComplex.Zero, cj.From(j));
                else { 
                  if (beta != 1.0) { 
                    ArrayKernels.O(n - j - 1, (DoubleComplex)beta, cj.From(j + 1));
                    c[j, j] = new DoubleComplex(beta * c[j, j].Re);
                  } else c[j, j] = new DoubleComplex(c[j, j].Re);
                }
                for(l = 0; l < k; l++) { 
                  al = a.Column(l);
                  bl = b.Column(l);
                  if (aRowJ[l] != DoubleComplex.Zero || bRowJ[l] != DoubleComplex.Zero) { 
                    temp1 = DoubleComplex.ConjugateMultiply(bRowJ[l], alpha);
                    temp2 = DoubleComplex.Conjugate(Extreme.Mathematics.Generic.DoubleComplexOperations.Multiply(alpha, aRowJ[l]));
                    for(i = j + 1; i < n; i++) { 
                      cj[i] = Extreme.Mathematics.Generic.DoubleComplexOperations.Add(Extreme.Mathematics.Generic.DoubleComplexOperations.Add(cj[i], Extreme.Mathematics.Generic.DoubleComplexOperations.Multiply(al[i], temp1)), Extreme.Mathematics.Generic.DoubleComplexOperations.Multiply(bl[i], temp2));
                    }
                    // Lower storage updates the diagonal after the rows below it. The two never
                    // overlap, so the order does not change the result.
                    cj[j] = new DoubleComplex(
                      cj[j].Re + 
                      Extreme.Mathematics.Generic.DoubleComplexOperations.Add(
                      Extreme.Mathematics.Generic.DoubleComplexOperations.Multiply(aRowJ[l], temp1), Extreme.Mathematics.Generic.DoubleComplexOperations.Multiply(bRowJ[l], temp2)).Re);
                  }
                }
              }
            }
          } else { 
            if (upper) { 
              for(j = 0; j < n; j++) { 
                bj = b.Column(j);
                aj = a.Column(j);
                cj = c.Column(j);
                // Here the loop runs up to and including the diagonal, which is handled inside the
                // loop rather than in a separate pass.
                for(i = 0; i <= j; i++) { 
                  ai = a.Column(i);
                  bi = b.Column(i);
                  temp1 = ArrayKernels.Z(k, ai, bj);
                  temp2 = ArrayKernels.Z(k, bi, aj);
                  // For i == j the result is forced real, and only the real part of the old
                  // diagonal is scaled by beta.
                  if (i == j) { 
                    if (beta == DoubleComplex.Zero.Re) 
                      cj[j] = new DoubleComplex(
                        Extreme.Mathematics.Generic.DoubleComplexOperations.Add(Extreme.Mathematics.Generic.DoubleComplexOperations.Multiply(alpha, temp1), DoubleComplex.ConjugateMultiply(alpha, temp2)).Re);
                    else 
                      cj[j] = new DoubleComplex(
                        beta * cj[j].Re + 
                        Extreme.Mathematics.Generic.DoubleComplexOperations.Add(Extreme.Mathematics.Generic.DoubleComplexOperations.Multiply(alpha, temp1), DoubleComplex.ConjugateMultiply(alpha, temp2)).Re);
                  } else { 
                    // When beta is zero, the old off-diagonal value is not read, so leftover NaN
                    // values do not carry through.
                    if (beta == DoubleComplex.Zero.Re) 
                      cj[i] = 
                        Extreme.Mathematics.Generic.DoubleComplexOperations.Add(Extreme.Mathematics.Generic.DoubleComplexOperations.Multiply(alpha, temp1), DoubleComplex.ConjugateMultiply(alpha, temp2));
                    else 
                      cj[i] = 
                        Extreme.Mathematics.Generic.DoubleComplexOperations.Add(Extreme.Mathematics.Generic.DoubleComplexOperations.Add(
                        Extreme.Mathematics.Generic.DoubleComplexOperations.Multiply((DoubleComplex)(double)beta, cj[i]),
                        Extreme.Mathematics.Generic.DoubleComplexOperations.Multiply(alpha, temp1)), DoubleComplex.ConjugateMultiply(alpha, temp2));
                  }
                }
              }
            } else { 
              for(j = 0; j < n; j++) { 
                bj = b.Column(j);
                aj = a.Column(j);
                cj = c.Column(j);
                // Lower storage covers rows j through n-1 of column j, starting with the diagonal.
                for(i = j; i < n; i++) { 
                  ai = a.Column(i);
                  bi = b.Column(i);
                  temp1 = ArrayKernels.Z(k, ai, bj);
                  temp2 = ArrayKernels.Z(k, bi, aj);
                  if (i == j) { 
                    if (beta == DoubleComplex.Zero.Re) 
                      cj[j] = new DoubleComplex(
                        Extreme.Mathematics.Generic.DoubleComplexOperations.Add(Extreme.Mathematics.Generic.DoubleComplexOperations.Multiply(alpha, temp1), DoubleComplex.ConjugateMultiply(alpha, temp2)).Re);
                    else 
                      cj[j] = new DoubleComplex(
                        beta * cj[j].Re + 
                        Extreme.Mathematics.Generic.DoubleComplexOperations.Add(Extreme.Mathematics.Generic.DoubleComplexOperations.Multiply(alpha, temp1), DoubleComplex.ConjugateMultiply(alpha, temp2)).Re);
                  } else { 
                    if (beta == DoubleComplex.Zero.Re) 
                      cj[i] = 
                        Extreme.Mathematics.Generic.DoubleComplexOperations.Add(Extreme.Mathematics.Generic.DoubleComplexOperations.Multiply(alpha, temp1), DoubleComplex.ConjugateMultiply(alpha, temp2));
                    else 
                      cj[i] = 
                        Extreme.Mathematics.Generic.DoubleComplexOperations.Add(Extreme.Mathematics.Generic.DoubleComplexOperations.Add(
                        Extreme.Mathematics.Generic.DoubleComplexOperations.Multiply((DoubleComplex)(double)beta, cj[i]),
                        Extreme.Mathematics.Generic.DoubleComplexOperations.Multiply(alpha, temp1)), DoubleComplex.ConjugateMultiply(alpha, temp2));
                  }
                }
              }
            }
          }
        }
      }
    }

    #endregion // BLAS Level 3

    #region XLAM Generic

    /// <summary>
    /// Copies a matrix.
    /// </summary>
    /// <param name="storageTriangle">
    /// Indicates whether the matrix is stored as a full matrix, in its upper triangle only, or in its lower triangle only.
    /// </param>
    /// <param name="m">
    /// The row dimension of the matrix.
    /// </param>
    /// <param name="n">
    /// The column dimension of the matrix.
    /// </param>
    /// <param name="a">
    /// The source matrix.
    /// </param>
    /// <param name="b">
    /// The matrix that receives the values from <paramref name="a"/>.
    /// </param>
    /// <remarks>
    /// The <paramref name="storageTriangle"/> argument should specify <see cref="MatrixTriangle.All"/> when
    /// applied to full matrices. For symmetric and Hermitian matrices, set it to <see cref="MatrixTriangle.Upper"/>
    /// in order to copy the upper half of the matrix, or <see cref="MatrixTriangle.Lower"/> in order to
    /// copy the lower half.
    /// </remarks>
    public override void Copy(MatrixTriangle storageTriangle, int m, int n, Array2D<DoubleComplex> a, Array2D<DoubleComplex> b) {
      // For full storage the whole m by n block is copied. For Upper or Lower, only that triangle
      // is copied, as the remarks describe.
      ManagedLapack.ZLACPY(storageTriangle, m, n, a, b);
    }


    /// <summary>
    /// Returns the norm of a full matrix.
    /// </summary>
    /// <param name="norm">
    /// A <see cref="MatrixNorm"/> value that specifies the norm to return.
    /// </param>
    /// <param name="m">
    /// The row dimension of the matrix.
    /// </param>
    /// <param name="n">
    /// The column dimension of the matrix.
    /// </param>
    /// <param name="a">
    /// The matrix.
    /// </param>
    /// <returns>
    /// The norm of a matrix.
    /// </returns>
    public override double FullMatrixNorm(MatrixNorm norm, int m,
      int n, Array2D<DoubleComplex> a) {

      // A work array is allocated only for the infinity norm. For every other norm, null is passed
      // on.
      Array1D<double> work = (double[])null;
      // The work length is at least one, so a matrix with zero rows still gets a valid array. For
      // example, m = 0 gives a length of 1.
      if (norm == MatrixNorm.InfinityNorm) 
        work = new Array1D<double>(Math.Max(m, 1));

      return LapackRoutines.ZLANGE(norm, m, n, a, work);
    }

    /// <summary>
    /// Returns the norm of a triangular matrix.
    /// </summary>
    /// <param name="norm">
    /// A <see cref="MatrixNorm"/> value that specifies the norm to return.
    /// </param>
    /// <param name="storageTriangle">
    /// Indicates whether the matrix is stored in its upper triangle or in its lower triangle.
    /// </param>
    /// <param name="diag">
    /// A <see cref="MatrixDiagonal"/> value that specifies whether the diagonal is unit or non-unit.
    /// </param>
    /// <param name="m">
    /// The row dimension of the matrix.
    /// </param>
    /// <param name="n">
    /// The column dimension of the matrix.
    /// </param>
    /// <param name="a">
    /// The matrix.
    /// </param>
    /// <returns>
    /// The norm of the matrix.
    /// </returns>
    public override double TriangularMatrixNorm(MatrixNorm norm,
      MatrixTriangle storageTriangle, MatrixDiagonal diag, int m, int n, Array2D<DoubleComplex> a) {

      Array1D<double> work = (double[])null;
      if (norm == MatrixNorm.InfinityNorm) 
        work = new Array1D<double>(Math.Max(m, 1));

      return LapackRoutines.ZLANTR(norm, storageTriangle, diag, m, n, a, work);
    }

    /// <summary>
    /// Returns the norm of a symmetric matrix.
    /// </summary>
    /// <param name="norm">
    /// A <see cref="MatrixNorm"/> value that specifies the norm to return.
    /// </param>
    /// <param name="storageTriangle">
    /// Indicates whether the matrix is stored in its upper triangle or in its lower triangle.
    /// </param>
    /// <param name="n">
    /// The order of the matrix.
    /// </param>
    /// <param name="a">
    /// The matrix.
    /// </param>
    /// <returns>
    /// The norm of the matrix.
    /// </returns>
    public override double SymmetricMatrixNorm(MatrixNorm norm,
      MatrixTriangle storageTriangle, int n, Array2D<DoubleComplex> a) {

      Array1D<double> work = (double[])null;
      // Symmetric and Hermitian matrices are square, so the work length follows the order n
      // instead of a row count.
      if (norm == MatrixNorm.InfinityNorm) 
        work = new Array1D<double>(Math.Max(n, 1));

      return LapackRoutines.ZLANSY(norm, storageTriangle, n, a, work);
    }

    /// <summary>
    /// Returns the norm of a Hermitian matrix.
    /// </summary>
    /// <param name="norm">
    /// A <see cref="MatrixNorm"/> value that specifies the norm to return.
    /// </param>
    /// <param name="storageTriangle">
    /// Indicates whether the matrix is stored in its upper triangle or in its lower triangle.
    /// </param>
    /// <param name="n">
    /// The order of the matrix.
    /// </param>
    /// <param name="a">
    /// The matrix.
    /// </param>
    /// <returns>
    /// The norm of the matrix.
    /// </returns>
    public override double HermitianMatrixNorm(MatrixNorm norm,
      MatrixTriangle storageTriangle, int n, Array2D<DoubleComplex> a) {
      
      Array1D<double> work = (double[])null;
      if (norm == MatrixNorm.InfinityNorm) 
        work = new Array1D<double>(Math.Max(n, 1));

      // Hermitian storage is routed to a different helper from the symmetric case.
      return LapackRoutines.ZLANHE(norm, storageTriangle, n, a, work);
    }

    #endregion // XLAM Generic

    #region ILinearAlgebraOperations<DoubleComplex> Members

    /// <summary>
    /// The complex interface returns the real norm as a complex value with a zero imaginary part.
    /// </summary>
    DoubleComplex ILinearAlgebraOperations<DoubleComplex>.FullMatrixNorm(MatrixNorm norm, int m, int n, Array2D<DoubleComplex> a) {
      return (DoubleComplex)this.FullMatrixNorm(norm, m, n, a);
    }

    DoubleComplex ILinearAlgebraOperations<DoubleComplex>.TriangularMatrixNorm(MatrixNorm norm, MatrixTriangle storageTriangle, MatrixDiagonal diag,
      int m, int n, Array2D<DoubleComplex> a) {
      return (DoubleComplex)this.TriangularMatrixNorm(norm, storageTriangle, diag, m, n, a);
    }

    DoubleComplex ILinearAlgebraOperations<DoubleComplex>.SymmetricMatrixNorm(MatrixNorm norm, MatrixTriangle storageTriangle,
      int n, Array2D<DoubleComplex> a) {
      return (DoubleComplex)this.SymmetricMatrixNorm(norm, storageTriangle, n, a);
    }

    DoubleComplex ILinearAlgebraOperations<DoubleComplex>.HermitianMatrixNorm(MatrixNorm norm, MatrixTriangle storageTriangle,
      int n, Array2D<DoubleComplex> a) {
      return (DoubleComplex)this.HermitianMatrixNorm(norm, storageTriangle, n, a);
    }

    #endregion

    /// <summary>
    /// A record of ten limits. It is either entirely unlimited or holds the fixed values set in the
    /// constructor.
    /// </summary>
    internal struct SQ { 
 public int O;
 public int V;
 public int Z;
 public int AB;
 public int BB;
 public int CB;
 public int DB;
 public int EB;
 public int FB;
 public int GB;
 /// <summary>
 /// Passing true sets every field to int.MaxValue, so no value can be larger. Passing false assigns
 /// the fixed values below.
 /// </summary>
 public SQ(bool unlimited)
{
 if ( unlimited )
 { 
  O = int.MaxValue;
  V = int.MaxValue;
  Z = int.MaxValue;
  AB = int.MaxValue;
  BB = int.MaxValue;
  CB = int.MaxValue;
  DB = int.MaxValue;
  EB = int.MaxValue;
  FB = int.MaxValue;
  GB = int.MaxValue;
 }
 else
 { 
  O = 7;
  V = 13;
  Z = 13;
  AB = 9;
  BB = 3;
  CB = 4;
  DB = 4;
  EB = 20;
  FB = 6;
  GB = 14;
 } 
}
 }
 internal struct TQ { 
 public int O;
 public int V;
 public int Z;
 public int AB;
 public int BB;
 public int CB;
 public int DB;
 public int EB;
 public int FB;
 public int GB;
 public int HB;
 /// <summary>
 /// Passing true sets every field to int.MaxValue. Passing false assigns the fixed values below.
 /// </summary>
 public TQ(bool unlimited)
{
 if ( unlimited )
 { 
  O = int.MaxValue;
  V = int.MaxValue;
  Z = int.MaxValue;
  AB = int.MaxValue;
  BB = int.MaxValue;
  CB = int.MaxValue;
  DB = int.MaxValue;
  EB = int.MaxValue;
  FB = int.MaxValue;
  GB = int.MaxValue;
  HB = int.MaxValue;
 }
 else
 { 
  O = 200000;
  V = 200;
  Z = 200;
  AB = 200;
  BB = 200;
  CB = 200;
  DB = 200;
  EB = 200;
  FB = 200;
  GB = 20;
  HB = 20;
 } 
}
 }
 internal struct UQ { 
 public long O;
 public long V;
 public long Z;
 public long AB;
 public long BB;
 public long CB;
 /// <summary>
 /// Uses long fields. Passing true sets each to long.MaxValue, and passing false assigns the fixed
 /// values below.
 /// </summary>
 public UQ(bool unlimited)
{
 if ( unlimited )
 { 
  O = long.MaxValue;
  V = long.MaxValue;
  Z = long.MaxValue;
  AB = long.MaxValue;
  BB = long.MaxValue;
  CB = long.MaxValue;
 }
 else
 { 
  O = 125L;
  V = 216L;
  Z = 343L;
  AB = 512L;
  BB = 125L;
  CB = 125L;
 } 
}
 }
}
}
