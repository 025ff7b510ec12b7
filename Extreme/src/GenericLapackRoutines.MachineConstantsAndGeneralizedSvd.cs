using System;
using Extreme.Collections;
using Extreme.Mathematics;
using System.Numerics;

namespace Extreme
{
  internal partial class GenericLapackRoutines<A>
  {
    /// <summary>
    /// Picks the constant table that matches A. Any other type gets null, so the caller must check
    /// for it before invoking.
    /// </summary>
    private static Func<char, A> O()
    {
      if (typeof(A) == typeof(double))
        return (Func<char, A>)(object)new Func<char, double>(GenericLapackRoutines<A>.O);
      if (typeof(A) == typeof(float))
        return (Func<char, A>)(object)new Func<char, float>(GenericLapackRoutines<A>.dob);
      if (typeof(A) == typeof(Quad))
        return (Func<char, A>)(object)new Func<char, Quad>(GenericLapackRoutines<A>.doc);
      if (typeof(A) == typeof(BigFloat))
        return (Func<char, A>)(object)new Func<char, BigFloat>(GenericLapackRoutines<A>.dod);
      if (typeof(A) == typeof(BigRational))
        return (Func<char, A>)(object)new Func<char, BigRational>(GenericLapackRoutines<A>.doe);
      else
        return null;
    }

    /// <summary>
    /// Constant table for double, keyed by one letter in either case. 'P' is always 'E' times the
    /// base 'B', and an unknown letter gives NaN rather than throwing.
    /// </summary>
    private static double O(char which)
    {
      switch (which)
      {
        case 'B':
        case 'b':
          return 2.0;
        case 'E':
        case 'e':
          return 2.220446049250313E-16;
        case 'P':
        case 'p':
          return 4.440892098500626E-16;
        case 'N':
        case 'n':
          return 53.0;
        case 'R':
        case 'r':
          return 1.0;
        case 'M':
        case 'm':
          return -1021.0;
        case 'U':
        case 'u':
          return 2.2250738585072014E-308;
        case 'L':
        case 'l':
          return 1024.0;
        case 'O':
        case 'o':
          return double.MaxValue;
        case 'S':
        case 's':
          return 2.2250738585072014E-308;
        default:
          return double.NaN;
      }
    }

    /// <summary>
    /// Same letter keys as the double table, with float values. 'P' is again twice 'E'.
    /// </summary>
    private static float dob(char which)
    {
      switch (which)
      {
        case 'B':
        case 'b':
          return 2f;
        case 'E':
        case 'e':
          return 1.1920929E-07f;
        case 'P':
        case 'p':
          return 2.3841858E-07f;
        case 'N':
        case 'n':
          return 24f;
        case 'R':
        case 'r':
          return 1f;
        case 'M':
        case 'm':
          return -125f;
        case 'U':
        case 'u':
          return 1.1754944E-38f;
        case 'L':
        case 'l':
          return 128f;
        case 'O':
        case 'o':
          return float.MaxValue;
        case 'S':
        case 's':
          return 1.1754944E-38f;
        default:
          return float.NaN;
      }
    }

    /// <summary>
    /// Quad table. 'P' and 'S' are built from Quad.Epsilon, so they follow whatever precision Quad
    /// has.
    /// </summary>
    private static Quad doc(char which)
    {
      switch (which)
      {
        case 'B':
        case 'b':
          return (Quad)2.0;
        case 'E':
        case 'e':
          return Quad.Epsilon;
        case 'P':
        case 'p':
          return (Quad)2.0 * Quad.Epsilon;
        case 'N':
        case 'n':
          return (Quad)113;
        case 'R':
        case 'r':
          return Quad.One;
        case 'M':
        case 'm':
          return (Quad)(-16381);
        case 'U':
        case 'u':
          return Quad.MinPositiveValue;
        case 'L':
        case 'l':
          return (Quad)16384;
        case 'O':
        case 'o':
          return Quad.MaxValue;
        case 'S':
        case 's':
          return (Quad.One + Quad.Epsilon) * Quad.MinNormalizedValue;
        default:
          return Quad.NaN;
      }
    }

    /// <summary>
    /// BigFloat has no fixed precision, so the constants are derived from the current default
    /// accuracy goal. They can change if that default changes.
    /// </summary>
    private static BigFloat dod(char which)
    {
      AccuracyGoal accuracyGoal = BigFloat.DefaultAccuracyGoal;
      // 2^-BinaryPrecision is the value used as 'E'. With a precision of 100 bits it is 2^-100.
      BigFloat bigFloat = BigFloat.ScaleByPowerOfTwo(BigFloat.One, -accuracyGoal.BinaryPrecision);
      switch (which)
      {
        case 'B':
        case 'b':
          return new BigFloat(2);
        case 'E':
        case 'e':
          return bigFloat;
        case 'P':
        case 'p':
          return BigFloat.ScaleByPowerOfTwo(bigFloat, 1);
        case 'N':
        case 'n':
          return (BigFloat) accuracyGoal.BinaryPrecision;
        case 'R':
        case 'r':
          return BigFloat.One;
        case 'M':
        case 'm':
          return (BigFloat)(-16384);
        case 'U':
        case 'u':
          // The exponent range is fixed at ±16384 and does not depend on the accuracy goal.
          return BigFloat.ScaleByPowerOfTwo(BigFloat.One, -16384);
        case 'L':
        case 'l':
          return (BigFloat) 16384;
        case 'O':
        case 'o':
          return BigFloat.ScaleByPowerOfTwo(BigFloat.One, 16384);
        case 'S':
        case 's':
          return BigFloat.ScaleByPowerOfTwo(BigFloat.One + bigFloat, -16384);
        default:
          return BigFloat.NaN;
      }
    }

    /// <summary>
    /// BigRational is exact, so every constant comes from the binary precision of an accuracy goal,
    /// kept as an exact fraction 1/2^precision.
    /// </summary>
    private static BigRational doe(char which)
    {
      AccuracyGoal accuracyGoal = BigFloat.QH.ig.V;
      BigRational bigRational = new BigRational(BigInteger.One, BigInteger.Pow((BigInteger) 2, accuracyGoal.BinaryPrecision));
      switch (which)
      {
        case 'B':
        case 'b':
          return new BigRational((BigInteger) 2);
        case 'E':
        case 'e':
          return bigRational;
        case 'P':
        case 'p':
          return 2 * bigRational;
        case 'N':
        case 'n':
          return (BigRational) accuracyGoal.BinaryPrecision;
        case 'R':
        case 'r':
          return BigRational.One;
        case 'M':
        case 'm':
          return (BigRational)(-16384);
        case 'U':
        case 'u':
          // 'U' returns the same value as 'E' here, not a separate underflow threshold.
          return bigRational;
        case 'L':
        case 'l':
          return (BigRational) 16384;
        case 'O':
        case 'o':
          // 'O' is the reciprocal of 'E'. With precision 100 it is 2^100.
          return BigRational.One / bigRational;
        case 'S':
        case 's':
          return (BigRational.One + bigRational) * bigRational;
        default:
          // Unlike the other tables, an unknown letter gives zero, because BigRational has no NaN.
          return BigRational.Zero;
      }
    }

    /// <summary>
    /// Solves op(A)·X = B in place in b, using a band LU factorization already stored in ab with
    /// pivots in ipiv. A negative info names the argument that failed the check, and the routine
    /// returns without touching b.
    /// </summary>
    public static void Gbtrs(TransposeOperation trans, int n, int kl, int ku, int nrhs, Array2D<A> ab, Array1D<int> ipiv, Array2D<A> b, out int info)
    {
      info = 0;
      bool lnoti = false;
      int j = 0;
      int column = 0;
      int lm = 0;
      int ldab = ab.LeadingDimension;
      int ldb = b.LeadingDimension;
      info = 0;
      bool notrans = trans == TransposeOperation.None;
      if (!notrans && trans != TransposeOperation.Transpose && trans != TransposeOperation.ConjugateTranspose)
        info = -1;
      else if (n < 0)
        info = -2;
      else if (kl < 0)
        info = -3;
      else if (ku < 0)
        info = -4;
      else if (nrhs < 0)
        info = -5;
      else if (ldab < 2 * kl + ku + 1)
        info = -7;
      else if (ldb < Math.Max(1, n))
        info = -10;
      if (info != 0)
      {
        Mathematics.Generic.CoreImplementations<A>.Blas.XERBLA("DGBTRS", -info);
      }
      else
      {
        if (n == 0 || nrhs == 0)
          return;
        // Row index (0-based) just below the diagonal in band storage, which is where the
        // multipliers of L start in each column.
        int kd = ku + kl + 1;
        lnoti = kl > 0;
        // Forward pass: apply each row swap, then the column of L, in the order the factorization
        // produced them. Reversing that order gives a wrong result.
        if (notrans)
        {
          if (lnoti)
          {
            j = 0;
            // The last row has no multipliers below it, so the loop stops at n-2.
            while (j <= n - 2)
            {
              // Clips the multiplier count near the bottom. With n=5, kl=2 and j=3 this gives
              // lm=1.
              lm = Math.Min(kl, n - j - 1);
              // Pivots are stored 1-based.
              int pivot = ipiv[j] - 1;
              if (pivot != j)
                Mathematics.Generic.CoreImplementations<A>.Blas.Swap(nrhs, b.Row(pivot), b.Row(j));
              Mathematics.Generic.CoreImplementations<A>.Blas.RankUpdate(lm, nrhs, Mathematics.Operations<A>.Negate.Invoke(Mathematics.Operations<A>.One), (ArraySlice<A>)ab.ColumnFrom(kd, j), b.Row(j), b.From(j + 1, 0));
              ++j;
            }
          }
          for (column = 0; column < nrhs; ++column)
            Mathematics.Generic.CoreImplementations<A>.Blas.BandTriangularSolveInPlace(MatrixTriangle.Upper, TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal, n, kl + ku, ab, (ArraySlice<A>)b.Column(column));
        }
        else
        {
          // The transposed case runs the forward pass backwards: solve with Uᵀ first, then apply
          // Lᵀ and the swaps from the last column to the first.
          for (column = 0; column < nrhs; ++column)
            Mathematics.Generic.CoreImplementations<A>.Blas.BandTriangularSolveInPlace(MatrixTriangle.Upper, TransposeOperation.Transpose, MatrixDiagonal.NonUnitDiagonal, n, kl + ku, ab, (ArraySlice<A>)b.Column(column));
          if (!lnoti)
            return;
          j = n - 2;
          while (j >= 0)
          {
            lm = Math.Min(kl, n - j - 1);
            Mathematics.Generic.CoreImplementations<A>.Blas.MultiplyAndAddInPlace(TransposeOperation.Transpose, lm, nrhs, Mathematics.Operations<A>.Negate.Invoke(Mathematics.Operations<A>.One), b.From(j + 1, 0), (ArraySlice<A>)ab.ColumnFrom(kd, j), Mathematics.Operations<A>.One, b.Row(j));
            int pivot = ipiv[j] - 1;
            if (pivot != j)
              Mathematics.Generic.CoreImplementations<A>.Blas.Swap(nrhs, b.Row(pivot), b.Row(j));
            --j;
          }
        }
      }
    }

    /// <summary>
    /// Preprocessing for the generalized SVD. It reduces a and b to triangular forms and returns
    /// the ranks k and l. Ranks are counted as diagonal entries larger than tola or tolb. tau and
    /// work must not overlap.
    /// </summary>
    public static void V(char jobu, char jobv, char jobq, int m, int p, int n, Array2D<A> a, Array2D<A> b, A tola, A tolb, out int k, out int l, Array2D<A> u, Array2D<A> v, Array2D<A> q, Array1D<int> iwork, Array1D<A> tau, Array1D<A> work, out int info)
    {
      k = 0;
      l = 0;
      info = 0;
      int lda = a.LeadingDimension;
      int ldb = b.LeadingDimension;
      int ldu = u.LeadingDimension;
      int ldv = v.LeadingDimension;
      int ldq = q.LeadingDimension;
      bool wantu = jobu == 'U';
      bool wantv = jobv == 'V';
      bool wantq = jobq == 'Q';
      bool forwrd = true;
      info = 0;
      if (!wantu && jobu != 'N')
        info = -1;
      else if (!wantv && jobv != 'N')
        info = -2;
      else if (!wantq && jobq != 'N')
        info = -3;
      else if (m < 0)
        info = -4;
      else if (p < 0)
        info = -5;
      else if (n < 0)
        info = -6;
      else if (lda < Math.Max(1, m))
        info = -8;
      else if (ldb < Math.Max(1, p))
        info = -10;
      else if (ldu < 1 || wantu && ldu < m)
        info = -16;
      else if (ldv < 1 || wantv && ldv < p)
        info = -18;
      else if (ldq < 1 || wantq && ldq < n)
        info = -20;
      if (info != 0)
      {
        Mathematics.Generic.CoreImplementations<A>.Blas.XERBLA("DGGSVP", -info);
      }
      else
      {
        // A zero in iwork marks every column as free to move during column-pivoted QR of b.
        ArrayKernels.O<int>(n, 0, iwork);
        GenericLapackRoutines<A>.DGEQPF(p, n, b, iwork, tau, work, out info);
        // The column order chosen while pivoting b must also be applied to a, so that both
        // matrices keep the same columns.
        GenericLapackRoutines<A>.DLAPMT(forwrd, m, n, a, iwork);
        l = 0;
        for (int i = 0; i < Math.Min(p, n); ++i)
        {
          // Numerical rank of b. Only diagonal entries above tolb count, which relies on pivoting
          // having moved the large entries to the front.
          if (Mathematics.Operations<A>.GreaterThan.Invoke(Mathematics.Operations<A>.Abs(b[i, i]), tolb))
            ++l;
        }
        if (wantv)
        {
          GenericLapackRoutines<A>.O(MatrixTriangle.Both, p, p, Mathematics.Operations<A>.Zero, Mathematics.Operations<A>.Zero, v);
          if (p > 1)
            GenericLapackRoutines<A>.V(MatrixTriangle.Lower, p - 1, n, b.From(1, 0), v.From(1, 0));
          // V must be formed here, before b's lower part is overwritten with zeros just below.
          GenericLapackRoutines<A>.DORG2R(p, p, Math.Min(p, n), v, tau, work, out info);
        }
        for (int j = 0; j <= l - 2; ++j)
          ArrayKernels.O<A>(l - j - 1, Mathematics.Operations<A>.Zero, b.Column(j).From(j + 1));
        if (p > l)
          GenericLapackRoutines<A>.O(MatrixTriangle.Both, p - l, n, Mathematics.Operations<A>.Zero, Mathematics.Operations<A>.Zero, b.From(l, 0));
        if (wantq)
        {
          GenericLapackRoutines<A>.O(MatrixTriangle.Both, n, n, Mathematics.Operations<A>.Zero, Mathematics.Operations<A>.One, q);
          GenericLapackRoutines<A>.DLAPMT(forwrd, n, n, q, iwork);
        }
        // When b has rank below n, an RQ step pushes b's nonzero block into its last l columns and
        // applies the same transform to a and q.
        if (p >= l && n != l)
        {
          GenericLapackRoutines<A>.DGERQ2(l, n, b, tau, work, out info);
          GenericLapackRoutines<A>.DORMR2(MatrixOperationSide.Right, TransposeOperation.Transpose, m, n, l, b, tau, a, work, out info);
          if (wantq)
            GenericLapackRoutines<A>.DORMR2(MatrixOperationSide.Right, TransposeOperation.Transpose, n, n, l, b, tau, q, work, out info);
          GenericLapackRoutines<A>.O(MatrixTriangle.Both, l, n - l, Mathematics.Operations<A>.Zero, Mathematics.Operations<A>.Zero, b);
          for (int j = n - l; j < n; ++j)
            ArrayKernels.O<A>(l - (j - n + l) - 1, Mathematics.Operations<A>.Zero, b.Column(j).From(j - n + l + 1));
        }
        // Clearing iwork again lets only the first n-l columns of a be pivoted in the second QR.
        ArrayKernels.O<int>(n - l, 0, iwork);
        GenericLapackRoutines<A>.DGEQPF(m, n - l, a, iwork, tau, work, out info);
        k = 0;
        for (int i = 0; i < Math.Min(m, n - l); ++i)
        {
          if (Mathematics.Operations<A>.GreaterThan.Invoke(Mathematics.Operations<A>.Abs(a[i, i]), tola))
            ++k;
        }
        // Applies the same Qᵀ to the last l columns of a, which are not part of that QR.
        GenericLapackRoutines<A>.DORM2R(MatrixOperationSide.Left, TransposeOperation.Transpose, m, l, Math.Min(m, n - l), a, tau, a.From(0, n - l), work, out info);
        if (wantu)
        {
          GenericLapackRoutines<A>.O(MatrixTriangle.Both, m, m, Mathematics.Operations<A>.Zero, Mathematics.Operations<A>.Zero, u);
          if (m > 1)
            GenericLapackRoutines<A>.V(MatrixTriangle.Lower, m - 1, n - l, a.From(1, 0), u.From(1, 0));
          GenericLapackRoutines<A>.DORG2R(m, m, Math.Min(m, n - l), u, tau, work, out info);
        }
        if (wantq)
          GenericLapackRoutines<A>.DLAPMT(forwrd, n, n - l, q, iwork);
        for (int j = 0; j <= k - 2; ++j)
          ArrayKernels.O<A>(k - j - 1, Mathematics.Operations<A>.Zero, a.Column(j).From(j + 1));
        if (m > k)
          GenericLapackRoutines<A>.O(MatrixTriangle.Both, m - k, n - l, Mathematics.Operations<A>.Zero, Mathematics.Operations<A>.Zero, a.From(k, 0));
        if (n - l > k)
        {
          GenericLapackRoutines<A>.DGERQ2(k, n - l, a, tau, work, out info);
          if (wantq)
            GenericLapackRoutines<A>.DORMR2(MatrixOperationSide.Right, TransposeOperation.Transpose, n, n - l, k, a, tau, q, work, out info);
          GenericLapackRoutines<A>.O(MatrixTriangle.Both, k, n - l - k, Mathematics.Operations<A>.Zero, Mathematics.Operations<A>.Zero, a);
          for (int j = n - l - k; j < n - l; ++j)
            ArrayKernels.O<A>(k - (j - n + l + k) - 1, Mathematics.Operations<A>.Zero, a.Column(j).From(j - n + l + k + 1));
        }
        // Factors the block of a below row k and in the last l columns, and applies that factor to
        // u.
        if (m > k)
        {
          GenericLapackRoutines<A>.DGEQR2(m - k, l, a.From(k, n - l), tau, work, out info);
          if (wantu)
            GenericLapackRoutines<A>.DORM2R(MatrixOperationSide.Right, TransposeOperation.None, m, m - k, Math.Min(m - k, l), a.From(k, n - l), tau, u.From(0, k), work, out info);
          for (int j = n - l; j < n; ++j)
            ArrayKernels.O<A>(m - (j - n + k + l) - 1, Mathematics.Operations<A>.Zero, a.Column(j).From(j - n + k + l + 1));
        }
      }
    }

    /// <summary>
    /// Generalized SVD of a (m×n) and b (p×n). It calls the preprocessing routine, then the
    /// iteration, then sorts the results.
    /// </summary>
    public static void O(char jobu, char jobv, char jobq, int m, int n, int p, out int k, out int l, Array2D<A> a, Array2D<A> b, Array1D<A> alpha, Array1D<A> beta, Array2D<A> u, Array2D<A> v, Array2D<A> q, Array1D<A> work, Array1D<int> iwork, out int info)
    {
      k = 0;
      l = 0;
      info = 0;
      int ncycle = 0;
      A anorm = Mathematics.Operations<A>.Zero;
      A bnorm = Mathematics.Operations<A>.Zero;
      A ulp = Mathematics.Operations<A>.Zero;
      A unfl = Mathematics.Operations<A>.Zero;
      A tola = Mathematics.Operations<A>.Zero;
      A tolb = Mathematics.Operations<A>.Zero;
      A smax = Mathematics.Operations<A>.Zero;
      A temp = Mathematics.Operations<A>.Zero;
      int lda = a.LeadingDimension;
      int ldb = b.LeadingDimension;
      int ldu = u.LeadingDimension;
      int ldv = v.LeadingDimension;
      int ldq = q.LeadingDimension;
      bool wantu = jobu == 'U';
      bool wantv = jobv == 'V';
      bool wantq = jobq == 'Q';
      info = 0;
      if (!wantu && jobu != 'N')
        info = -1;
      else if (!wantv && jobv != 'N')
        info = -2;
      else if (!wantq && jobq != 'N')
        info = -3;
      else if (m < 0)
        info = -4;
      else if (n < 0)
        info = -5;
      else if (p < 0)
        info = -6;
      else if (lda < Math.Max(1, m))
        info = -10;
      else if (ldb < Math.Max(1, p))
        info = -12;
      else if (ldu < 1 || wantu && ldu < m)
        info = -16;
      else if (ldv < 1 || wantv && ldv < p)
        info = -18;
      else if (ldq < 1 || wantq && ldq < n)
        info = -20;
      if (info != 0)
      {
        Mathematics.Generic.CoreImplementations<A>.Blas.XERBLA("DGGSVD", -info);
      }
      else
      {
        anorm = GenericLapackRoutines<A>.DLANGE(MatrixNorm.OneNorm, m, n, a, work);
        bnorm = GenericLapackRoutines<A>.DLANGE(MatrixNorm.OneNorm, p, n, b, work);
        ulp = GenericLapackRoutines<A>.DLAMCH('P');
        unfl = GenericLapackRoutines<A>.DLAMCH('S');
        // Rank tolerance max(m,n)·max(‖A‖₁, 'S')·'P'. For example, m=3, n=4 and ‖A‖₁=2 give
        // 4·2·ulp = 8·ulp. The floor at 'S' keeps the tolerance positive for a zero matrix.
        tola = Mathematics.Operations<A>.Multiply.Invoke(Mathematics.Operations<A>.Multiply.Invoke(Mathematics.Operations<A>.FromInt32.Invoke(Math.Max(m, n)), Mathematics.Operations<A>.Max(anorm, unfl)), ulp);
        tolb = Mathematics.Operations<A>.Multiply.Invoke(Mathematics.Operations<A>.Multiply.Invoke(Mathematics.Operations<A>.FromInt32.Invoke(Math.Max(p, n)), Mathematics.Operations<A>.Max(bnorm, unfl)), ulp);
        // Passing work as tau and work.From(n) as workspace keeps the first n entries reserved for
        // tau.
        GenericLapackRoutines<A>.V(jobu, jobv, jobq, m, p, n, a, b, tola, tolb, out k, out l, u, v, q, iwork, work, work.From(n), out info);
        GenericLapackRoutines<A>.DTGSJA(jobu, jobv, jobq, m, p, n, k, l, a, b, tola, tolb, alpha, beta, u, v, q, work, out ncycle, out info);
        // Sorts a copy of alpha, so alpha itself stays in its original order.
        Mathematics.Generic.CoreImplementations<A>.Blas.Copy(n, (ArraySlice<A>)alpha, (ArraySlice<A>)work);
        int count = Math.Min(l, m - k);
        // Selection sort, descending, over entries k through k+count-1. iwork records the 1-based
        // position each entry was swapped with, so the caller can apply the same permutation.
        for (int i = 0; i < count; ++i)
        {
          int isub = i + 1;
          smax = work[k + i];
          int j = i + 2;
          while (j <= count)
          {
            temp = work[k + j - 1];
            if (Mathematics.Operations<A>.GreaterThan.Invoke(temp, smax))
            {
              isub = j;
              smax = temp;
            }
            ++j;
          }
          if (isub != i + 1)
          {
            work[k + isub - 1] = work[k + i];
            work[k + i] = smax;
            iwork[k + i] = k + isub;
          }
          else
            iwork[k + i] = k + i + 1;
        }
      }
    }
  }
}
