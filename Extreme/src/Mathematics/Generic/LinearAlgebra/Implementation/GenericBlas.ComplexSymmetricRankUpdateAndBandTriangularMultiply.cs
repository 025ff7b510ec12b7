/*
 * Implements two complex matrix routines on matrices addressed by column: a symmetric rank-k
 * update that rewrites one triangle of C as alpha·A·Aᵀ + beta·C or alpha·Aᵀ·A + beta·C, and an
 * in-place product x := op(A)·x with a triangular band matrix A. Both check their arguments first
 * and report the first bad one through XERBLA with a routine name and an argument position, then
 * return early on empty sizes. The band routine also turns 1-based stride offsets into 0-based
 * indices, including negative strides, where x is walked from its far end.
 */
using System;
using System.Linq;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Implementation;

namespace Extreme.Mathematics.Generic.LinearAlgebra.Implementation
{
  public partial class GenericBlas<T> : LinearAlgebraOperations<T, Complex<T>>, IParallelized
  {

    /// <summary>
    /// Overwrites only the triangle of c chosen by uplo (rows 0..j of column j for Upper, rows
    /// j..n-1 for Lower). When trans is None, A is n×k and the result is alpha·A·Aᵀ + beta·C. When
    /// trans is Transpose, A is k×n and the result is alpha·Aᵀ·A + beta·C. The other triangle is
    /// never read or written. ConjugateTranspose is rejected as argument 2.
    /// </summary>
    public override void SymmetricRankUpdate(
      MatrixTriangle uplo,
      TransposeOperation trans,
      int n,
      int k,
      Complex<T> alpha,
      Array2D<Complex<T>> a,
      Complex<T> beta,
      Array2D<Complex<T>> c
    )
    {
      // consts
      Complex<T> zero = Complex<T>.Zero;
      Complex<T> one = Complex<T>.One;
      int j;
      int l;
      int nrowa;
      // locs
      Complex<T> temp;
      int info;
      int jl;
      int lda = a.LeadingDimension;
      int ldc = c.LeadingDimension;
      Array1D<Complex<T>> cj, aj4, aj5, aj6;
      var upper = (uplo == MatrixTriangle.Upper);
  
      // nrowa is the number of rows A must have: n when A·Aᵀ is formed and k when Aᵀ·A is formed.
      // It sets the minimum leading dimension of a checked below.
      if ((trans == TransposeOperation.None))
      {
        nrowa = n;
      }
      else
      {
        nrowa = k;
      }
      upper = (uplo == MatrixTriangle.Upper);
      // Checks run in argument order and stop at the first failure; codes 7 and 10 stand for the
      // leading dimensions of a and c, counted as if alpha, a, beta and c each held a position.
      info = 0;
      if (!((upper || (uplo == MatrixTriangle.Lower))))
      {
        info = 1;
      }
      else if (!(((trans == TransposeOperation.None) ||
                    (trans == TransposeOperation.Transpose))))
      {
        info = 2;
      }
      else if ((n < 0))
      {
        info = 3;
      }
      else if ((k < 0))
      {
        info = 4;
      }
      else if ((lda < Math.Max(1, nrowa)))
      {
        info = 7;
      }
      else if ((ldc < Math.Max(1, n)))
      {
        info = 10;
      }
      if ((info != 0))
      {
        this.XERBLA("ZSYRK ", info);
      }
      else if (((n == 0) ||
                (((Equals(alpha, zero) ||
                   (k == 0)) &&
                  Equals(beta, one)))))
      {
        // Nothing changes when n is zero, or when the added term vanishes (alpha or k zero) while
        // beta is one, so C is left as is.
        return;
      }
      else if (Equals(alpha, zero))
      {
        // With alpha zero only beta·C remains; a zero beta fills the triangle with zeros instead
        // of multiplying, so the old entries are not read.
        if (upper)
        {
          if (Equals(beta, zero))
          {
            for (j = 0; j < n; j++)
            {
              cj = c.Column(j);
              // In the upper triangle, column j covers rows 0..j, which is j+1 entries from the
              // top.
              BlasKernels<Complex<T>>.Fill((j + 1), zero, cj);
            }
          }
          else
          {
            for (j = 0; j < n; j++)
            {
              cj = c.Column(j);
              BlasKernels<T>.Scale((j + 1), beta, cj);
            }
          }
        }
        else
        {
          if (Equals(beta, zero))
          {
            for (j = 0; j < n; j++)
            {
              cj = c.Column(j);
              // In the lower triangle, column j covers rows j..n-1, which is n-j entries starting
              // at the diagonal; for example, n=4, j=1 covers rows 1, 2 and 3.
              BlasKernels<Complex<T>>.Fill((n - j), zero, cj.From(j));
            }
          }
          else
          {
            for (j = 0; j < n; j++)
            {
              cj = c.Column(j);
              BlasKernels<T>.Scale((n - j), beta, cj.From(j));
            }
          }
        }
      }
      else if ((trans == TransposeOperation.None))
      {
        if (upper)
        {
          // Column by column: scale the triangle part of column j by beta, then add alpha·A[j,l]
          // times column l of A for each l. This builds column j of A·Aᵀ as a sum of k scaled
          // columns.
          for (j = 0; j < n; j++)
          {
            cj = c.Column(j);
            ArraySlice<Complex<T>> conjSlice = a.Row(j);
            if (Equals(beta, zero))
            {
              BlasKernels<Complex<T>>.Fill((j + 1), zero, cj);
            }
            else if (!Equals(beta, one))
            {
              BlasKernels<T>.Scale((j + 1), beta, cj);
            }
            for (l = 0; l < k; l++)
            {
              aj4 = a.Column(l);
              // A zero A[j,l] would add nothing, so the whole AddScaled pass for that term is
              // skipped.
              if (!Equals(conjSlice[l], zero))
              {
                temp = Operations<Complex<T>>.Multiply(alpha, conjSlice[l]);
                // Only the first j+1 rows of column l are added, matching the upper part of column
                // j of C.
                BlasKernels<T>.AddScaled((j + 1),
                       cj,
                       temp,
                       aj4);
              }
            }
          }
        }
        else
        {
          for (j = 0; j < n; j++)
          {
            cj = c.Column(j);
            var conjSlice = a.Row(j);
            if (Equals(beta, zero))
            {
              BlasKernels<Complex<T>>.Fill((n - j), zero, cj.From(j));
            }
            else if (!Equals(beta, one))
            {
              BlasKernels<T>.Scale((n - j), beta, cj.From(j));
            }
            for (l = 0; l < k; l++)
            {
              aj5 = a.Column(l);
              if (!Equals(conjSlice[l], zero))
              {
                temp = Operations<Complex<T>>.Multiply(alpha, conjSlice[l]);
                // Both slices start at row j so that rows j..n-1 of A and C line up.
                BlasKernels<T>.AddScaled((n - j), cj.From(j), temp,
                        aj5.From(j));
              }
            }
          }
        }
      }
      else
      {
        // Each entry C[jl,j] is computed directly as alpha times the dot product of columns jl and
        // j of A over their k rows, then combined with beta·C[jl,j].
        if (upper)
        {
          for (j = 0; j < n; j++)
          {
            aj6 = a.Column(j);
            cj = c.Column(j);
            // jl runs 0..j for the upper triangle; for example, j=2 computes rows 0, 1 and 2.
            for (jl = 0; jl < (j + 1); jl++)
            {
              temp = zero;
              Array1D<Complex<T>> ajSlice = a.Column(jl);
              temp = Operations<Complex<T>>.Add(temp, BlasKernels<T>.Dot(k, ajSlice, aj6));
              // When beta is zero the old C[jl,j] is not read, so its prior value never enters the
              // result.
              if (Equals(beta, zero))
                cj[jl] = Operations<Complex<T>>.Multiply(alpha, temp);
              else cj[jl] =
                Operations<Complex<T>>.Add(Operations<Complex<T>>.Multiply(alpha, temp),
                                           Operations<Complex<T>>.Multiply(beta, cj[jl]));
            }
          }
        }
        else
        {
          for (j = 0; j < n; j++)
          {
            aj6 = a.Column(j);
            cj = c.Column(j);
            // Lower triangle: jl runs from the diagonal j down to row n-1.
            for (jl = j; jl < n; jl++)
            {
              temp = zero;
              Array1D<Complex<T>> ajSlice = a.Column(jl);
              temp = Operations<Complex<T>>.Add(temp, BlasKernels<T>.Dot(k, ajSlice, aj6));
              if (Equals(beta, zero))
                cj[jl] = Operations<Complex<T>>.Multiply(alpha, temp);
              else cj[jl] =
                Operations<Complex<T>>.Add(Operations<Complex<T>>.Multiply(alpha, temp),
                                           Operations<Complex<T>>.Multiply(beta, cj[jl]));
            }
          }
        }
      }
    }

    /// <summary>
    /// Replaces x with op(A)·x, where A is n×n triangular with k off-diagonals stored in band form,
    /// column j of a holding column j of A. For Upper, A[i,j] sits at a[k+i-j, j] with the diagonal
    /// in row k; for Lower, A[i,j] sits at a[i-j, j] with the diagonal in row 0. With UnitDiagonal
    /// the stored diagonal is not read and is taken as one. lda must be at least k+1, and incx may
    /// be negative but not zero.
    /// </summary>
    public override void BandTriangularMultiplyInPlace(
      MatrixTriangle uplo,
      TransposeOperation trans,
      MatrixDiagonal diag,
      int n,
      int k,
      Array2D<Complex<T>> a,
      ArraySlice<Complex<T>> x
    )
    {
      // consts
      Complex<T> zero = Complex<T>.Zero;
      int ix;
      int j;
      int kdiag;
      int l;
      bool tran;
      bool nounit;
      Complex<T> temp;
      int i = 0;
      int info;
      int kx = 0;
      int lda = a.LeadingDimension;
      Array1D<Complex<T>> xv = x.AsArray1D();
      int incx = x.Stride;
      Array1D<Complex<T>> aj;
      info = 0;
      if (!(((uplo == MatrixTriangle.Upper) ||
             (uplo == MatrixTriangle.Lower))))
      {
        info = 1;
      }
      else if (!((((((trans == TransposeOperation.None) ||
                     (trans == TransposeOperation.Transpose)) ||
                    (trans ==
                     TransposeOperation.
                       ConjugateTranspose))))))
      {
        info = 2;
      }
      else if (!((((diag == MatrixDiagonal.UnitDiagonal) ||
                   (diag == MatrixDiagonal.NonUnitDiagonal)))))
      {
        info = 3;
      }
      else if ((n < 0))
      {
        info = 4;
      }
      else if ((k < 0))
      {
        info = 5;
      }
      else if ((lda < (k + 1)))
      {
        info = 7;
      }
      else if ((incx == 0))
      {
        info = 9;
      }
      if ((info != 0))
      {
        this.XERBLA("ZTBMV ", info);
        return;
      }
      else if ((n == 0))
      {
        return;
      }
      tran = (trans == TransposeOperation.Transpose);
      nounit = (diag == MatrixDiagonal.NonUnitDiagonal);
      // kx is the 1-based position of the first element of x, and a negative stride starts it at
      // the far end. Example n=3, incx=-2: kx = 1-(2·-2) = 5, so ix = 4 and elements 0, 1, 2 sit
      // at xv[4], xv[2], xv[0]. For incx 1, kx stays 0 and is not used, since those branches index
      // xv[j] directly.
      if ((incx <= 0))
      {
        kx = (1 - (((n - 1) * incx)));
      }
      else if ((incx != 1))
      {
        kx = 1;
      }
      if ((trans == TransposeOperation.None))
      {
        if ((uplo == MatrixTriangle.Upper))
        {
          // Upper, no transpose: ascending j works because step j writes only entries with index
          // below j, so x[j] still holds its input value when it becomes the multiplier.
          kdiag = k;
          if ((incx == 1))
          {
            for (j = 0; j < n; j++)
            {
              aj = a.Column(j);
              // A zero x[j] adds nothing to the rows above and leaves x[j] zero, so the column is
              // skipped.
              if (!Equals(xv[j], zero))
              {
                temp = xv[j];
                l = (kdiag - j);
                // i starts at max(0, j-k), the top of the band in column j; for example, j=5, k=2
                // updates rows 3 and 4 using a[k-2,5] and a[k-1,5].
                for (i = Math.Max(1, (((j + 1) - k))) - 1; i < j; i++)
                {
                  xv[i] = Operations<Complex<T>>.Add(xv[i],
                                                     Operations<Complex<T>>.
                                                       Multiply(temp, aj[(l + i)]));
                }
                if (nounit)
                {
                  xv[j] = Operations<Complex<T>>.Multiply(xv[j], a[kdiag, j]);
                }
              }
            }
          }
          else
          {
            ix = (kx - 1);
            for (j = 0; j < n; j++)
            {
              aj = a.Column(j);
              if (!Equals(xv[ix], zero))
              {
                temp = xv[ix];
                l = (kdiag - j);
                var jx = kx - 1;
                for (i = Math.Max(1, (((j + 1) - k))) - 1; i < j; i++)
                {
                  xv[jx] = Operations<Complex<T>>.Add(xv[jx],
                                                      Operations<Complex<T>>.
                                                        Multiply(temp, aj[(l + i)]));
                  jx = (jx + incx);
                }
                if (nounit)
                {
                  xv[ix] = Operations<Complex<T>>.Multiply(xv[ix], a[kdiag, j]);
                }
              }
              ix = (ix + incx);
              // kx-1 tracks the storage position of row max(0, j-k), where the next column's
              // updates begin. It moves one stride only once j ≥ k: with k=2, columns 0 to 2 start
              // at row 0 and column 3 starts at row 1.
              if (((j + 1) > k))
              {
                kx = (kx + incx);
              }
            }
          }
        }
        else if ((incx == 1))
        {
          // Lower, no transpose: descending j keeps x[j] at its input value until its own step,
          // because each earlier step (larger j) wrote only rows below itself.
          for (j = (n - 1); j >= 0; j--)
          {
            aj = a.Column(j);
            if (!Equals(xv[j], zero))
            {
              temp = xv[j];
              // l = -j, so aj[l+i] reads a[i-j, j]; i=j+1 reads row 1, the first subdiagonal.
              l = ((1 - ((j + 1))));
              for (i = Math.Min(n, (j + k + 1)) - 1; i >= (j + 1);
                   i--)
              {
                xv[i] = Operations<Complex<T>>.Add(xv[i],
                                                   Operations<Complex<T>>.
                                                     Multiply(temp, aj[(l + i)]));
              }
              if (nounit)
              {
                xv[j] = Operations<Complex<T>>.Multiply(xv[j], a[0, j]);
              }
            }
          }
        }
        else
        {
          // kx moves to the 1-based position of x[n-1]; kx-1 then tracks row min(n-1, j+k) and
          // steps back one stride once n-j > k.
          kx = (kx + (((n - 1) * incx)));
          ix = (kx - 1);
          for (j = (n - 1); j >= 0; j--)
          {
            aj = a.Column(j);
            if (!Equals(xv[ix], zero))
            {
              temp = xv[ix];
              l = ((1 - ((j + 1))));
              var jx = kx - 1;
              for (i = Math.Min(n, (j + k + 1)) - 1; i >= (j + 1);
                   i--)
              {
                xv[jx] = Operations<Complex<T>>.Add(xv[jx],
                                                    Operations<Complex<T>>.
                                                      Multiply(temp, aj[(l + i)]));
                jx = (jx - incx);
              }
              if (nounit)
              {
                xv[ix] = Operations<Complex<T>>.Multiply(xv[ix], a[0, j]);
              }
            }
            ix = (ix - incx);
            if (((n - j) > k))
            {
              kx = (kx - incx);
            }
          }
        }
      }
      else if ((uplo == MatrixTriangle.Upper))
      {
        kdiag = k;
        if ((incx == 1))
        {
          // Transposed upper: x[j] becomes the diagonal term times x[j], plus the sum over i from
          // max(0, j-k) to j-1 of A[i,j]·x[i]. Descending j leaves every x[i] with i<j unchanged
          // until its own step.
          for (j = (n - 1); j >= 0; j--)
          {
            aj = a.Column(j);
            temp = xv[j];
            l = (kdiag - j);
            // tran is true only for Transpose; the remaining valid value, ConjugateTranspose,
            // takes the else path using ConjugateMultiply on each band entry.
            if (tran)
            {
              if (nounit)
              {
                temp = Operations<Complex<T>>.Multiply(temp, a[kdiag, j]);
              }
              for (i = (j - 1); i >= Math.Max(1, ((j + 1) - k)) - 1;
                   i--)
              {
                temp = Operations<Complex<T>>.Add(temp,
                                                  Operations<Complex<T>>.
                                                    Multiply(aj[(l + i)], xv[i]));
              }
            }
            else
            {
              if (nounit)
              {
                temp = Operations<Complex<T>>.ConjugateMultiply(a[kdiag, j], temp);
              }
              for (i = (j - 1); i >= Math.Max(1, ((j + 1) - k)) - 1;
                   i--)
              {
                temp = Operations<Complex<T>>.Add(temp,
                                                  Operations<Complex<T>>.
                                                    ConjugateMultiply(aj[(l + i)], xv[i]));
              }
            }
            xv[j] = temp;
          }
        }
        else
        {
          // kx starts at the position of x[n-1]; decrementing it at each step, before the inner
          // loop, makes kx-1 the position of x[j-1], where the sum begins.
          kx = (kx + (((n - 1) * incx)));
          ix = (kx - 1);
          for (j = (n - 1); j >= 0; j--)
          {
            aj = a.Column(j);
            temp = xv[ix];
            kx = (kx - incx);
            var jx2 = kx - 1;
            l = (kdiag - j);
            if (tran)
            {
              if (nounit)
              {
                temp = Operations<Complex<T>>.Multiply(temp, a[kdiag, j]);
              }
              for (i = (j - 1); i >= Math.Max(1, ((j + 1) - k)) - 1;
                   i--)
              {
                temp = Operations<Complex<T>>.Add(temp,
                                                  Operations<Complex<T>>.
                                                    Multiply(aj[(l + i)], xv[jx2]));
                jx2 = (jx2 - incx);
              }
            }
            else
            {
              if (nounit)
              {
                temp = Operations<Complex<T>>.ConjugateMultiply(a[kdiag, j], temp);
              }
              for (i = (j - 1); i >= Math.Max(1, ((j + 1) - k)) - 1;
                   i--)
              {
                temp = Operations<Complex<T>>.Add(temp,
                                                  Operations<Complex<T>>.
                                                    ConjugateMultiply(aj[(l + i)], xv[jx2]));
                jx2 = (jx2 - incx);
              }
            }
            xv[ix] = temp;
            ix = (ix - incx);
          }
        }
      }
      else if ((incx == 1))
      {
        // Transposed lower: x[j] becomes the diagonal term times x[j], plus A[i,j]·x[i] for i =
        // j+1..min(n-1, j+k). Ascending j keeps those x[i] unchanged until their own step.
        for (j = 0; j < n; j++)
        {
          aj = a.Column(j);
          temp = xv[j];
          l = ((1 - ((j + 1))));
          if (tran)
          {
            if (nounit)
            {
              temp = Operations<Complex<T>>.Multiply(temp, a[0, j]);
            }
            for (i = (j + 1); i < Math.Min(n, (j + k + 1));
                 i++)
            {
              temp = Operations<Complex<T>>.Add(temp,
                                                Operations<Complex<T>>.
                                                  Multiply(aj[(l + i)], xv[i]));
            }
          }
          else
          {
            if (nounit)
            {
              temp = Operations<Complex<T>>.ConjugateMultiply(a[0, j], temp);
            }
            for (i = (j + 1); i < Math.Min(n, (j + k + 1));
                 i++)
            {
              temp = Operations<Complex<T>>.Add(temp,
                                                Operations<Complex<T>>.
                                                  ConjugateMultiply(aj[(l + i)], xv[i]));
            }
          }
          xv[j] = temp;
        }
      }
      else
      {
        // ix starts at x[0]; kx is advanced before each inner loop so that kx-1 is the position of
        // x[j+1], the first entry summed.
        ix = (kx - 1);
        for (j = 0; j < n; j++)
        {
          aj = a.Column(j);
          temp = xv[ix];
          kx = (kx + incx);
          var jx2 = kx - 1;
          l = ((1 - ((j + 1))));
          if (tran)
          {
            if (nounit)
            {
              temp = Operations<Complex<T>>.Multiply(temp, a[0, j]);
            }
            for (i = (j + 1); i < Math.Min(n, (j + k + 1));
                 i++)
            {
              temp = Operations<Complex<T>>.Add(temp,
                                                Operations<Complex<T>>.
                                                  Multiply(aj[(l + i)], xv[jx2]));
              jx2 = (jx2 + incx);
            }
          }
          else
          {
            if (nounit)
            {
              temp = Operations<Complex<T>>.ConjugateMultiply(a[0, j], temp);
            }
            for (i = (j + 1); i < Math.Min(n, (j + k + 1));
                 i++)
            {
              temp = Operations<Complex<T>>.Add(temp,
                                                Operations<Complex<T>>.
                                                  ConjugateMultiply(aj[(l + i)],
                                                                    xv[
                                                                      jx2]));
              jx2 = (jx2 + incx);
            }
          }
          xv[ix] = temp;
          ix = (ix + incx);
        }
      }
    }
  }
}
