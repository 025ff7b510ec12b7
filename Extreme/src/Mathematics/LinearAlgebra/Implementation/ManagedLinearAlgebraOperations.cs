/*
 * Implements double and complex BLAS-style vector and matrix operations in managed code, and in
 * hybrid mode hands large calls to a native implementation. Each level 1 and level 2 method first
 * settles trivial cases such as zero length or an identity scalar. It then sends the call to
 * m_implementation when one is set and the size exceeds a value read from sd or dg, and otherwise
 * runs it in managed code, either through the shared SDOperations instance or through the private
 * triangular kernels below. m_implementation is set in the constructor when a native
 * implementation is already registered, or later by the AddedImplementation handler, so calls made
 * after that point can move to native code. The Givens rotation builders always run here, and the
 * explicit interface members map Hermitian and conjugate forms onto symmetric and plain ones for
 * real data, and route complex vector forms through matrix forms.
 */
namespace Extreme.Mathematics.LinearAlgebra.Implementation
{
  using System;
  using System.Diagnostics.CodeAnalysis;
  using System.Reflection;

  using Extreme.Mathematics;
  using Extreme.Mathematics.Implementation;
  using Extreme.Collections;
  using Extreme.Mathematics.LinearAlgebra;

  /// <summary>
  /// Contains the linear algebra operations implemented as managed methods.
  /// </summary>
  public partial class ManagedLinearAlgebraOperations : LinearAlgebraOperations<double, DoubleComplex>,
    ILinearAlgebraOperations<double>, ILinearAlgebraOperations<DoubleComplex>, IImplementation, IParallelized
  {
    /// <summary>
    /// Initializes a new instance of the <strong>ManagedLinearAlgebraOperations</strong> class.
    /// </summary>
    protected ManagedLinearAlgebraOperations()
      : this(false)
    {
    }

    /// <summary>
    /// Only a hybrid instance looks for native code: it takes the already registered native
    /// implementation if there is one and subscribes to AddedImplementation for later ones. A
    /// non-hybrid instance leaves m_implementation null, so it runs managed code unless the
    /// internal one-argument ImplementationManager_AddedImplementation sets it.
    /// </summary>
    internal ManagedLinearAlgebraOperations(bool bHybrid)
    {
      m_bHybrid = bHybrid;

      if (bHybrid)
      {
        // If we have a native BLAS, use it in the hybrid implementation
        if (ImplementationManager<LinearAlgebraOperations<double, DoubleComplex>>.HasNativeImplementation)
          m_implementation = ImplementationManager<LinearAlgebraOperations<double, DoubleComplex>>.NativeImplementation;

        // Check for new native implementations
        ImplementationManager<LinearAlgebraOperations<double, DoubleComplex>>.AddedImplementation +=
          ImplementationManager_AddedImplementation;
      }
    }

    #region // Implementation management

    /// <summary>
    /// Set once by the constructor; it selects the Name string and gates whether the event handler
    /// accepts new implementations.
    /// </summary>
    private bool m_bHybrid;
    /// <summary>
    /// Target for delegated calls; while it is null every dispatching method takes its managed
    /// branch.
    /// </summary>
    private LinearAlgebraOperations<double, DoubleComplex> m_implementation;
    #endregion

    #region // Constants for optimization
    /// <summary>
    /// Compared exactly with alpha and beta to skip work, e.g. scaling by One or adding with beta
    /// == One and alpha == 0.
    /// </summary>
    private const double One = 1.0;
    /// <summary>
    /// Rescaling factor for CreateModifiedGivensRotation; gamsq below equals gam * gam, since 4096
    /// * 4096 = 16777216.
    /// </summary>
    private const double gam = 4096.0;
    private const double gamsq = 1.6777216e+07;

    /// <summary>
    /// The level 1 methods compare n against members of sd to choose between m_implementation and
    /// SDOperations.
    /// </summary>
    private static SQ sd = new SQ(false);
    /// <summary>
    /// One static instance is shared by all objects of this class for the managed level 1 paths.
    /// </summary>
    internal static readonly ManagedDoubleLinearAlgebraOperations SDOperations = new ManagedDoubleLinearAlgebraOperations();

    /// <summary>
    /// The level 2 methods compare sizes against members of dg in the same way.
    /// </summary>
    private static TQ dg = new TQ(false);
    private static UQ dt = new UQ(false);
    #endregion

    #region // Protected reimplementation of parent class properties

    /// <inheritdoc/>
    public override string Name
    {
      get
      {
        // The text depends only on the constructor flag, not on whether a native implementation
        // was actually found.
        return m_bHybrid ? "Hybrid managed/native implementation" : "Managed implementation";
      }
    }

    /// <inheritdoc/>
    public override ProcessorArchitecture Platform
    {
      get
      {
        // The AddedImplementation handler treats MSIL as the mark of a managed implementation, so
        // this value keeps such implementations, this class included, from being taken as a native
        // target.
        return ProcessorArchitecture.MSIL;
      }
    }
    #endregion

    #region // Public reimplementation of parent class methods

    #region // BLAS Level 1

    /// <summary>
    /// Unlike the event handler, this overload sets m_implementation unconditionally, without the
    /// hybrid flag or platform check, and can also replace an existing implementation.
    /// </summary>
    internal void ImplementationManager_AddedImplementation(
      LinearAlgebraOperations<double, DoubleComplex> implementation)
    {
      m_implementation = implementation;
    }

    /// <summary>
    /// Because m_implementation must be null to get past the first check, only the first non-MSIL
    /// implementation added after construction is kept; later ones are ignored.
    /// </summary>
    private void ImplementationManager_AddedImplementation(
      object sender, ImplementationEventArgs<LinearAlgebraOperations<double, DoubleComplex>> e)
    {
      // Only a hybrid implementation that has no native implementation yet picks up new implementations
      if (!m_bHybrid || m_implementation != null)
        return;

      // If this is not a portable implementation, use it in the hybrid implementation
      if (e.Implementation.Platform != ProcessorArchitecture.MSIL)
        m_implementation = e.Implementation;
    }

    /// <inheritdoc/>
    public override void MultiplyInPlace(int n, double alpha, ArraySlice<double> x)
    {
      // Check length
      if (n == 0)
        return;

      // Multiply by 1 does nothing
      if (alpha == One)
        return;

      // Native code for long vectors
      if (m_implementation != null && n > sd.O)
        m_implementation.MultiplyInPlace(n, alpha, x);

      // Managed code for short vectors
      else
        SDOperations.MultiplyInPlace(n, alpha, x);
    }

    /// <inheritdoc/>
    public override void MultiplyAndAddInPlace(int n, double alpha, ArraySlice<double> x, ArraySlice<double> y)
    {
      // Check length
      if (n == 0 || alpha == 0.0)
        return;

      // Native code for long vectors
      if (m_implementation != null && n > sd.V)
        m_implementation.MultiplyAndAddInPlace(n, alpha, x, y);

      // Managed code for short vectors
      else
        SDOperations.MultiplyAndAddInPlace(n, alpha, x, y);
    }

    /// <inheritdoc/>
    public override double DotProduct(int n, ArraySlice<double> x, ArraySlice<double> y)
    {
      // Native code for long vectors
      if (m_implementation != null && n > sd.Z)
        return m_implementation.DotProduct(n, x, y);

      // Managed code for short vectors
      else
      {
        // Only the managed branch guards non-positive n; the native branch is reached only when n
        // exceeds sd.Z.
        if (n <= 0)
          return 0;
        // Reached only for small n or when no native implementation is set.
        return SDOperations.DotProduct(n, x, y);
      }
    }

    /// <inheritdoc/>
    public override void Swap(int n, ArraySlice<double> x, ArraySlice<double> y)
    {
      // Check length
      if (n == 0)
        return;

      // Native code for long vectors
      if (m_implementation != null && n > sd.AB)
        m_implementation.Swap(n, x, y);

      // Managed code for short vectors
      else
        SDOperations.Swap(n, x, y);
    }

    /// <inheritdoc/>
    public override void Copy(int n, ArraySlice<double> x, ArraySlice<double> y)
    {
      // Native code for long vectors
      if (m_implementation != null && n > sd.BB)
        m_implementation.Copy(n, x, y);

      // Managed code for short vectors
      else
        SDOperations.Copy(n, x, y);
    }

    /// <inheritdoc/>
    public override double TwoNorm(int n, ArraySlice<double> x)
    {
      // Error check
      if (n < 1)
        return 0.0;

      // One value
      if (n == 1)
        return Math.Abs(x[0]);

      // Native code for long vectors
      if (m_implementation != null && n > sd.CB)
        return m_implementation.TwoNorm(n, x);

      // Managed code for short vectors
      else
        return SDOperations.TwoNorm(n, x);
    }

    /// <inheritdoc/>
    public override double OneNorm(int n, ArraySlice<double> x)
    {
      // No error, length 0 vectors return 0
      if (n == 0)
        return 0.0;

      // Native code for long vectors
      if (m_implementation != null && n > sd.DB)
        return m_implementation.OneNorm(n, x);

      // Managed code for short vectors
      else
        return SDOperations.OneNorm(n, x);
    }

    /// <inheritdoc/>
    public override int AbsoluteMaxIndex(int n, ArraySlice<double> x)
    {
      // Native code for long vectors
      if (m_implementation != null && n > sd.EB)
        return m_implementation.AbsoluteMaxIndex(n, x);

      // Managed code for short vectors
      else
        return SDOperations.AbsoluteMaxIndex(n, x);
    }

    /// <inheritdoc/>
    public override void CreateGivensRotation(ref double a, ref double b, ref double c, ref double s)
    {
      // Builds a plane rotation that zeroes b, writing r into a and a reconstruction value into b.
      // Example a = 3, b = 4: scale = 7, r = 7 * sqrt(9/49 + 16/49) = 5, c = 0.6, s = 0.8; since
      // |b| >= |a| and c != 0, roe = 1/c ≈ 1.667, so a becomes 5 and b ≈ 1.667.
      double absA = Math.Abs(a);
      double absB = Math.Abs(b);
      // r takes the sign of whichever input has the larger magnitude; on a tie b wins.
      double sign = absA > absB ? a : b;
      // Dividing by |a| + |b| before squaring keeps the squares from overflowing or underflowing
      // for very large or very small inputs.
      double scale = absA + absB;

      double r, roe;
      if (scale != 0.0)
      {
        double aScaled = a / scale;
        double bScaled = b / scale;
        if (sign < 0.0)
          r = -scale * Math.Sqrt(aScaled * aScaled + bScaled * bScaled);
        else
          r = scale * Math.Sqrt(aScaled * aScaled + bScaled * bScaled);
        c = a / r;
        s = b / r;
        // roe defaults to 1 for the case |b| >= |a| with c == 0, e.g. a = 0, b = 5 gives c = 0, s
        // = 1, roe = 1.
        roe = 1.0;
        // For a = 4, b = 3: r = 5, c = 0.8, s = 0.6 and roe = s = 0.6, a value below one; the case
        // |b| >= |a| instead stores 1/c, which is at least one.
        if (absA > absB)
          roe = s;
        if (absB >= absA && c != 0.0)
          roe = 1.0 / c;
      }
      else
      {
        // Both inputs zero: the identity rotation is returned and a and b become 0.
        c = 1.0;
        s = 0.0;
        roe = 0.0;
        r = 0.0;
      }

      a = r;
      b = roe;
    }

    /// <inheritdoc/>
    public override void Rotate(int n, ArraySlice<double> x, ArraySlice<double> y, double c, double s)
    {
      // Check length
      if (n == 0)
        return;

      // No action
      if (c == 1.0 && s == 0.0)
        return;

      // Native code for long vectors
      if (m_implementation != null && n > sd.FB)
        m_implementation.Rotate(n, x, y, c, s);

      // Managed code for short vectors
      else
        SDOperations.Rotate(n, x, y, c, s);
    }

    /// <inheritdoc/>
    public override void CreateModifiedGivensRotation(ref double d1, ref double d2, ref double x1, double y1, double[] param)
    {
      // param needs five slots: param[0] holds the flag, param[1] to param[4] the entries h11,
      // h21, h12, h22.
      if (ReferenceEquals(param, null))
        throw new ArgumentNullException("param");
      if (param.Length < 5)
        throw new DimensionMismatchException(DimensionType.Length, "param");

      int flag;
      double u, h11, h21, h12, h22;
      h11 = h21 = h12 = h22 = 0.0;

      // A negative d1 has no valid rotation, so flag -1 with a zero matrix is written and d1, d2
      // and x1 are cleared.
      if (d1 < 0.0)
      {
        param[0] = -1.0;
        param[1] = param[2] = param[3] = param[4] = d1 = d2 = x1 = 0.0;
      }
      else
      {
        double p2 = d2 * y1;
        // Flag -2 marks the identity; param[1] to param[4] are left as they were.
        if (p2 == 0.0)
        {
          param[0] = -2.0;
        }
        else
        {
          double p1 = d1 * x1;
          double q2 = p2 * y1;
          double q1 = p1 * x1;
          // Choose the form whose divisions use the larger of the two products. Example d1 = d2 =
          // 1, x1 = 2, y1 = 1: q1 = 4 > q2 = 1, h21 = -0.5, h12 = 0.5, u = 1.25, so d1 = d2 = 0.8
          // and x1 = 2.5; H = [[1, 0.5], [-0.5, 1]] maps (2, 1) to (2.5, 0).
          if (Math.Abs(q1) > Math.Abs(q2))
          {
            // In this flag 0 form the diagonal of H is implicitly one, so only the off-diagonal
            // entries are computed.
            h21 = -y1 / x1;
            h12 = p2 / p1;

            u = 1 - h12 * h21;
            // A non-positive u would make the new weights non-positive or infinite, so the
            // rotation is zeroed out as in the d1 < 0 case.
            if (u <= 0)
            {
              param[0] = -1.0;
              param[1] = param[2] = param[3] = param[4] = d1 = d2 = x1 = 0.0;
              return;
            }

            flag = 0;
            d1 = d1 / u;
            d2 = d2 / u;
            x1 = x1 * u;
          }
          else
          {
            // q2 = d2 * y1 * y1 is negative only when d2 is negative; that case is rejected like a
            // negative d1.
            if (q2 < 0)
            {
              param[0] = -1.0;
              param[1] = param[2] = param[3] = param[4] = d1 = d2 = x1 = 0.0;
              return;
            }

            // In the flag 1 form the off-diagonal entries are implicitly -1 and 1, and the roles
            // of d1 and d2 swap, hence the exchange through temp.
            flag = 1;
            h11 = p1 / p2;
            h22 = x1 / y1;
            u = 1 + h11 * h22;
            double temp = d2 / u;
            d2 = d1 / u;
            d1 = temp;
            x1 = y1 * u;
          }

          // Rescaling keeps d1 between rgamsq and gamsq; a zero d1 is skipped because multiplying
          // it would never leave the loop.
          if (d1 <= 5.960464477539063E-08) // rgamsq
          {
            if (d1 != 0.0)
            {
              // Before scaling, the implicit entries of the flag 0 or flag 1 form are written out
              // and the flag becomes -1, since scaled entries are no longer one.
              if (flag == 0)
              {
                h11 = 1.0;
                h22 = 1.0;
                flag = -1;
              }
              else if (flag > 0.0)
              {
                h21 = -1.0;
                h12 = 1.0;
                flag = -1;
              }
              do
              {
                // d1 grows by gam squared while x1, h11 and h12 shrink by gam, so d1 * x1 * x1 is
                // unchanged: (d1 * gam^2) * (x1 / gam)^2 = d1 * x1^2.
                d1 = d1 * gamsq;
                x1 = x1 * 0.000244140625; // rgam
                h11 = h11 * 0.000244140625;
                h12 = h12 * 0.000244140625;
              } while (d1 <= 5.960464477539063E-08); // rgamsq
            }
          }
          else if (d1 >= gamsq)
          {
            if (d1 != 0.0)
            {
              if (flag == 0)
              {
                h11 = 1.0;
                h22 = 1.0;
                flag = -1;
              }
              else if (flag > 0.0)
              {
                h21 = -1.0;
                h12 = 1.0;
                flag = -1;
              }
              // The mirror of the loop above: d1 shrinks by gam squared while x1 and the first row
              // of H grow by gam.
              do
              {
                d1 = d1 * 5.960464477539063E-08; // rgamsq
                x1 = x1 * gam;
                h11 = h11 * gam;
                h12 = h12 * gam;
              } while (d1 >= gamsq);
            }
          }

          // d2 may be negative, so its magnitude is tested and each sign gets its own loop
          // condition; only the second row of H, h21 and h22, is scaled.
          if (Math.Abs(d2) <= 5.960464477539063E-08) // rgamsq
          {
            if (d2 != 0.0)
            {
              if (flag == 0)
              {
                h11 = 1.0;
                h22 = 1.0;
                flag = -1;
              }
              else if (flag > 0.0)
              {
                h21 = -1.0;
                h12 = 1.0;
                flag = -1;
              }
              if (d2 > 0.0)
              {
                do
                {
                  d2 = d2 * gamsq;
                  h21 = h21 * 0.000244140625; // rgam
                  h22 = h22 * 0.000244140625;
                } while (d2 <= 5.960464477539063E-08); // rgamsq
              }
              else
              {
                // For negative d2 the loop runs until d2 has moved below -rgamsq.
                do
                {
                  d2 = d2 * gamsq;
                  h21 = h21 * 0.000244140625; // rgam
                  h22 = h22 * 0.000244140625;
                } while (d2 >= -5.960464477539063E-08); // - rgamsq
              }
            }
          }
          else if (Math.Abs(d2) >= gamsq)
          {
            if (d2 != 0.0)
            {
              if (flag == 0)
              {
                h11 = 1.0;
                h22 = 1.0;
                flag = -1;
              }
              else if (flag > 0.0)
              {
                h21 = -1.0;
                h12 = 1.0;
                flag = -1;
              }

              // Large d2 is reduced the same way, with the loop condition matching its sign.
              if (d2 > 0.0)
              {
                do
                {
                  d2 = d2 * 5.960464477539063E-08; // rgamsq
                  h21 = h21 * gam;
                  h22 = h22 * gam;
                } while (d2 >= gamsq);
              }
              else
              {
                do
                {
                  d2 = d2 * 5.960464477539063E-08; // rgamsq
                  h21 = h21 * gam;
                  h22 = h22 * gam;
                } while (d2 <= -gamsq);
              }
            }
          }

          // Only the entries meaningful for the final flag are written: all four for -1, the
          // off-diagonal for 0, the diagonal for 1; the others keep their previous contents.
          param[0] = flag;
          if (flag < 0.0)
          {
            param[1] = h11;
            param[2] = h21;
            param[3] = h12;
            param[4] = h22;
          }
          else if (flag == 0)
          {
            param[2] = h21;
            param[3] = h12;
          }
          else
          {
            param[1] = h11;
            param[4] = h22;
          }
        }
      }
    }

    /// <inheritdoc/>
    public override void ApplyModifiedGivensRotation(int n, ArraySlice<double> x, ArraySlice<double> y, double[] param)
    {
      // The null check comes before dispatch so both paths reject a missing param the same way.
      if (ReferenceEquals(param, null))
        throw new ArgumentNullException("param");

      // Native code for long vectors
      if (m_implementation != null && n > sd.GB)
        m_implementation.ApplyModifiedGivensRotation(n, x, y, param);

      // Managed code for short vectors
      else
        SDOperations.ApplyModifiedGivensRotation(n, x, y, param);
    }
    #endregion

    #region // BLAS Level 1

    #region // Double-precision methods

    /// <summary>
    /// For real data conjugation does nothing, so the conjugate and Hermitian members below forward
    /// to the plain and symmetric methods with the same arguments.
    /// </summary>
    double ILinearAlgebraOperations<double>.ConjugateDotProduct(int n, ArraySlice<double> x, ArraySlice<double> y)
    {
      return DotProduct(n, x, y);
    }

    /// <summary>
    /// For real values the real one norm is the ordinary one norm.
    /// </summary>
    double ILinearAlgebraOperations<double>.RealOneNorm(int n, ArraySlice<double> x)
    {
      return OneNorm(n, x);
    }

    /// <summary>
    /// A real Hermitian matrix is symmetric, so the symmetric kernels give the same result.
    /// </summary>
    void ILinearAlgebraOperations<double>.HermitianMultiplyAndAddInPlace(MatrixTriangle storageTriangle,
      int order, double alpha, Array2D<double> a, ArraySlice<double> x, double beta, ArraySlice<double> y)
    {
      SymmetricMultiplyAndAddInPlace(storageTriangle, order, alpha, a, x, beta, y);
    }

    void ILinearAlgebraOperations<double>.ConjugateRankUpdate(int m, int n, double alpha, ArraySlice<double> x, ArraySlice<double> y, Array2D<double> a)
    {
      RankUpdate(m, n, alpha, x, y, a);
    }

    void ILinearAlgebraOperations<double>.HermitianRankUpdate(MatrixTriangle storageTriangle,
      int order, double alpha, ArraySlice<double> x, Array2D<double> a)
    {
      SymmetricRankUpdate(storageTriangle, order, alpha, x, a);
    }

    void ILinearAlgebraOperations<double>.HermitianRankUpdate(MatrixTriangle storageTriangle,
      int order, double alpha, ArraySlice<double> x, ArraySlice<double> y, Array2D<double> a)
    {
      SymmetricRankUpdate(storageTriangle, order, alpha, x, y, a);
    }

    void ILinearAlgebraOperations<double>.HermitianMultiplyAndAddInPlace(
      MatrixOperationSide side, MatrixTriangle storageTriangle,
      int m, int n, double alpha, Array2D<double> a, Array2D<double> b, double beta, Array2D<double> y)
    {
      SymmetricMultiplyAndAddInPlace(side, storageTriangle, m, n, alpha, a, b, beta, y);
    }

    void ILinearAlgebraOperations<double>.HermitianRankUpdate(MatrixTriangle storageTriangle,
      TransposeOperation trans, int n, int k, double alpha, Array2D<double> a, double beta, Array2D<double> c)
    {
      SymmetricRankUpdate(storageTriangle, trans, n, k, alpha, a, beta, c);
    }

    void ILinearAlgebraOperations<double>.HermitianRankUpdate(MatrixTriangle storageTriangle,
      TransposeOperation trans, int n, int k, double alpha,
      Array2D<double> a, Array2D<double> b, double beta, Array2D<double> c)
    {
      SymmetricRankUpdate(storageTriangle, trans, n, k, alpha, a, b, beta, c);
    }
    #endregion

    #region // Double-precision complex methods

    /// <summary>
    /// The complex one norm is returned as the value of RealOneNorm converted to a DoubleComplex.
    /// </summary>
    DoubleComplex ILinearAlgebraOperations<DoubleComplex>.OneNorm(int n, ArraySlice<DoubleComplex> x)
    {
      return (DoubleComplex)(double)RealOneNorm(n, x);
    }

    void ILinearAlgebraOperations<DoubleComplex>.CreateGivensRotation(ref DoubleComplex a, ref DoubleComplex b, ref DoubleComplex c, ref DoubleComplex s)
    {
      // No complex Givens rotation is built here; callers get NotSupportedException.
      throw new NotSupportedException();
    }

    void ILinearAlgebraOperations<DoubleComplex>.Rotate(int n, ArraySlice<DoubleComplex> x, ArraySlice<DoubleComplex> y, DoubleComplex c, DoubleComplex s)
    {
      // Only the real parts of c and s are passed to Rotate.
      Rotate(n, x, y, c.Re, s.Re);
    }

    void ILinearAlgebraOperations<DoubleComplex>.SymmetricMultiplyAndAddInPlace(MatrixTriangle storageTriangle, int order, DoubleComplex alpha, Array2D<DoubleComplex> a, ArraySlice<DoubleComplex> x, DoubleComplex beta, ArraySlice<DoubleComplex> y)
    {
      // The vector form is routed through the matrix form with m = 1, passing x and y through
      // AsArray2D with their own strides.
      SymmetricMultiplyAndAddInPlace(MatrixOperationSide.Right,
        storageTriangle, 1, order, alpha, a, x.AsArray2D(x.Stride), beta, y.AsArray2D(y.Stride));
    }

    void ILinearAlgebraOperations<DoubleComplex>.SymmetricRankUpdate(MatrixTriangle storageTriangle, int order, DoubleComplex alpha, ArraySlice<DoubleComplex> x, Array2D<DoubleComplex> a)
    {
      // Routed through the matrix rank update; beta is DoubleComplex.One so the existing contents
      // of a are accumulated into, not scaled.
      SymmetricRankUpdate(storageTriangle, TransposeOperation.Transpose,
        1, order, alpha, x.AsArray2D(x.Stride), DoubleComplex.One, a);
    }

    void ILinearAlgebraOperations<DoubleComplex>.SymmetricRankUpdate(MatrixTriangle storageTriangle, int order, DoubleComplex alpha, ArraySlice<DoubleComplex> x, ArraySlice<DoubleComplex> y, Array2D<DoubleComplex> a)
    {
      SymmetricRankUpdate(storageTriangle, TransposeOperation.Transpose, 1, order, alpha, x.AsArray2D(x.Stride), y.AsArray2D(y.Stride), DoubleComplex.One, a);
    }

    void ILinearAlgebraOperations<DoubleComplex>.HermitianRankUpdate(MatrixTriangle storageTriangle, int order, DoubleComplex alpha, ArraySlice<DoubleComplex> x, Array2D<DoubleComplex> a)
    {
      // Hermitian updates take a real alpha, so only alpha.Re is passed on.
      HermitianRankUpdate(storageTriangle, order, alpha.Re, x, a);
    }

    void ILinearAlgebraOperations<DoubleComplex>.HermitianRankUpdate(MatrixTriangle storageTriangle, TransposeOperation trans, int n, int k, DoubleComplex alpha, Array2D<DoubleComplex> a, DoubleComplex beta, Array2D<DoubleComplex> c)
    {
      // Both scalars of this Hermitian rank-k update are real, so only the real parts of alpha and
      // beta are forwarded.
      HermitianRankUpdate(storageTriangle, trans, n, k, alpha.Re, a, beta.Re, c);
    }

    void ILinearAlgebraOperations<DoubleComplex>.HermitianRankUpdate(MatrixTriangle storageTriangle, TransposeOperation trans, int n, int k, DoubleComplex alpha, Array2D<DoubleComplex> a, Array2D<DoubleComplex> b, DoubleComplex beta, Array2D<DoubleComplex> c)
    {
      // Here alpha stays complex and only beta is reduced to its real part.
      HermitianRankUpdate(storageTriangle, trans, n, k, alpha, a, b, beta.Re, c);
    }

    DoubleComplex ILinearAlgebraOperations<DoubleComplex>.TwoNorm(int n, ArraySlice<DoubleComplex> x)
    {
      // The real-valued norm is wrapped in a DoubleComplex to match the interface's return type.
      return new DoubleComplex(TwoNorm(n, x));
    }

    DoubleComplex ILinearAlgebraOperations<DoubleComplex>.RealOneNorm(int n, ArraySlice<DoubleComplex> x)
    {
      return new DoubleComplex(RealOneNorm(n, x));
    }

    #endregion
    #endregion

    #region // BLAS Level 2

    /// <inheritdoc/>
    public override void MultiplyAndAddInPlace(
      TransposeOperation transA, int m, int n, double alpha,
      Array2D<double> a, ArraySlice<double> x, double beta, ArraySlice<double> y)
    {
      // Error check
      if (m == 0 || n == 0 || (alpha == 0.0 && beta == One))
        return;

      // The work size m * n decides whether the call goes to native code; the trivial cases above
      // are already gone.
      if (m * n > dg.V && m_implementation != null)
      {
        m_implementation.MultiplyAndAddInPlace(transA, m, n, alpha, a, x, beta, y);
        return;
      }

      // For real matrices Conjugate needs no conjugation and is handled like None; y then has m
      // entries, while the transposed branch below writes n entries.
      if (transA == TransposeOperation.None || transA == TransposeOperation.Conjugate)
      {
        // With alpha == 0 the product drops out and y is only scaled by beta; alpha == One picks a
        // kernel overload without alpha.
        if (alpha == 0.0)
          BlasKernels<double>.Scale(m, beta, y);
        else if (alpha == One)
          GeneralMatrixVectorKernels.MultiplyAndAddInPlace(m, n, a, x, beta, y);
        else
          GeneralMatrixVectorKernels.MultiplyAndAddInPlace(m, n, alpha, a, x, beta, y);

      }
      else
      {
        if (alpha == 0.0)
          BlasKernels<double>.Scale(n, beta, y);
        else if (alpha == One)
          GeneralMatrixVectorKernels.TransposeMultiplyAndAddInPlace(m, n, a, x, beta, y);
        else
          GeneralMatrixVectorKernels.TransposeMultiplyAndAddInPlace(m, n, alpha, a, x, beta, y);
      }
    }

    /// <inheritdoc/>
    public override void TriangularMultiplyInPlace(MatrixTriangle storageTriangle,
      TransposeOperation transA, MatrixDiagonal diag, int n, Array2D<double> a, ArraySlice<double> x)
    {
      // Error check
      if (n == 0)
        return;

      // Only n is compared here, not n * n as in the general product.
      if (n > dg.BB && m_implementation != null)
      {
        m_implementation.TriangularMultiplyInPlace(storageTriangle, transA, diag, n, a, x);
        return;
      }

      // Eight kernels follow, one per combination of stored triangle, transposition and unit or
      // non-unit diagonal; Conjugate is again treated as None.
      if (storageTriangle == MatrixTriangle.Upper)
      {
        if (transA == TransposeOperation.None || transA == TransposeOperation.Conjugate)
        {
          if (diag == MatrixDiagonal.NonUnitDiagonal)
            UpperComputeInPlace1(n, a, x);
          else
            UpperComputeInPlace2(n, a, x);
        }
        else
        {
          if (diag == MatrixDiagonal.NonUnitDiagonal)
            UpperTransposeComputeInPlace1(n, a, x);
          else
            UpperTransposeComputeInPlace2(n, a, x);
        }
      }
      else
      {
        if (transA == TransposeOperation.None || transA == TransposeOperation.Conjugate)
        {
          if (diag == MatrixDiagonal.NonUnitDiagonal)
            LowerComputeInPlace1(n, a, x);
          else
            LowerComputeInPlace2(n, a, x);
        }
        else
        {
          if (diag == MatrixDiagonal.NonUnitDiagonal)
            LowerTransposeComputeInPlace1(n, a, x);
          else
            LowerTransposeComputeInPlace2(n, a, x);
        }
      }
    }

    /// <summary>
    /// Column-by-column in ascending order: column i adds x[i] times its part above the diagonal
    /// into x[0..i-1], then x[i] is scaled by a[i,i]. x[i] is read before it changes, so every
    /// contribution uses original values. Example a = [[2,3],[0,4]], x = (1,1): i = 0 gives x0 = 2;
    /// i = 1 gives x0 = 2 + 3 = 5, x1 = 4.
    /// </summary>
    private static void UpperComputeInPlace1(int n, Array2D<double> a, ArraySlice<double> x)
    {
      // Compute a*x for a upper triangular
      // x is overwritten
      if (x.Stride == 1)
      {
        // Both branches do the same arithmetic; the stride-one branch indexes through an Array1D
        // over x's backing array starting at x.Offset.
        Array1D<double> arrX = new Array1D<double>(x.Values, x.Offset);
        for (int i = 0; i < n; i++)
        {
          Array1D<double> ai = a.Column(i);
          BlasKernels<double>.AddScaled(i, arrX, arrX[i], ai);
          arrX[i] = arrX[i] * ai[i];
        }
      }
      else
      {
        for (int i = 0; i < n; i++)
        {
          Array1D<double> ai = a.Column(i);
          BlasKernels<double>.AddScaled(i, x, x[i], ai);
          x[i] = x[i] * ai[i];
        }
      }
    }

    /// <summary>
    /// As the non-unit kernel without the diagonal scaling; column 0 has nothing above the
    /// diagonal, so the loop starts at 1.
    /// </summary>
    private static void UpperComputeInPlace2(int n, Array2D<double> a, ArraySlice<double> x)
    {
      // Compute a*x for a upper triangular with unit diagonal
      // x is overwritten
      if (x.Stride == 1)
      {
        Array1D<double> arrX = new Array1D<double>(x.Values, x.Offset);
        for (int i = 1; i < n; i++)
          BlasKernels<double>.AddScaled(i, arrX, arrX[i], a.Column(i));
      }
      else
      {
        for (int i = 1; i < n; i++)
          BlasKernels<double>.AddScaled(i, x, x[i], a.Column(i));
      }
    }

    /// <summary>
    /// Entry k of the result is the dot product of x[0..k] with column k, so indices run from last
    /// to first, leaving x[0..k-1] still original when entry k is overwritten.
    /// </summary>
    private static void UpperTransposeComputeInPlace1(int n, Array2D<double> a, ArraySlice<double> x)
    {
      // Compute a'*x for a upper triangular
      // x is overwritten
      if (x.Stride == 1)
      {
        Array1D<double> arrX = new Array1D<double>(x.Values, x.Offset);
        for (int j = 1; j <= n; j++)
          arrX[n - j] = BlasKernels<double>.Dot(n - j + 1, arrX, a.Column(n - j));
      }
      else
      {
        for (int j = 1; j <= n; j++)
          x[n - j] = BlasKernels<double>.Dot(n - j + 1, x, a.Column(n - j));
      }
    }

    /// <summary>
    /// Unit diagonal: x[k] itself stands for the diagonal term, and the dot product covers only the
    /// k entries above it; x[0] stays unchanged.
    /// </summary>
    private static void UpperTransposeComputeInPlace2(int n, Array2D<double> a, ArraySlice<double> x)
    {
      // Compute a'*x for a upper triangular with unit diagonal
      // x is overwritten
      if (x.Stride == 1)
      {
        Array1D<double> arrX = new Array1D<double>(x.Values, x.Offset);
        for (int j = 1; j < n; j++)
          arrX[n - j] = arrX[n - j] + BlasKernels<double>.Dot(n - j, arrX, a.Column(n - j));
      }
      else
      {
        for (int j = 1; j < n; j++)
          x[n - j] = x[n - j] + BlasKernels<double>.Dot(n - j, x, a.Column(n - j));
      }
    }

    /// <summary>
    /// Columns are taken from last to first: column i adds x[i] times its entries below the
    /// diagonal into x[i+1..n-1], then x[i] is scaled by a[i,i]. Going downward keeps x[i] original
    /// until it is used; j - 1 is the count of entries below the diagonal.
    /// </summary>
    private static void LowerComputeInPlace1(int n, Array2D<double> a, ArraySlice<double> x)
    {
      // Compute a*x for a lower triangular
      // x is overwritten
      if (x.Stride == 1)
      {
        Array1D<double> arrX = new Array1D<double>(x.Values, x.Offset);
        for (int j = 1; j <= n; j++)
        {
          int i = n - j;
          Array1D<double> ai = a.Column(i);
          BlasKernels<double>.AddScaled(j - 1, arrX.From(i + 1), arrX[i], ai.From(i + 1));
          arrX[i] = arrX[i] * ai[i];
        }
      }
      else
      {
        for (int j = 1; j <= n; j++)
        {
          int i = n - j;
          Array1D<double> ai = a.Column(i);
          BlasKernels<double>.AddScaled(j - 1, x.From(i + 1), x[i], ai.From(i + 1));
          x[i] = x[i] * ai[i];
        }
      }
    }

    /// <summary>
    /// Starting at j = 2 skips the last column, which has no entries below the diagonal, and no
    /// diagonal scaling is done.
    /// </summary>
    private static void LowerComputeInPlace2(int n, Array2D<double> a, ArraySlice<double> x)
    {
      // Compute a*x for a lower triangular with unit diagonal
      // x is overwritten
      if (x.Stride == 1)
      {
        Array1D<double> arrX = new Array1D<double>(x.Values, x.Offset);
        for (int j = 2; j <= n; j++)
        {
          int i = n - j;
          Array1D<double> ai = a.Column(i);
          BlasKernels<double>.AddScaled(j - 1, arrX.From(i + 1), arrX[i], ai.From(i + 1));
        }
      }
      else
      {
        for (int j = 2; j <= n; j++)
        {
          int i = n - j;
          Array1D<double> ai = a.Column(i);
          BlasKernels<double>.AddScaled(j - 1, x.From(i + 1), x[i], ai.From(i + 1));
        }
      }
    }

    /// <summary>
    /// Entry j of the result is the dot product of x[j..n-1] with the part of column j from row j
    /// down; ascending order keeps the later entries of x original when read.
    /// </summary>
    private static void LowerTransposeComputeInPlace1(int n, Array2D<double> a, ArraySlice<double> x)
    {
      // Compute a'*x for a lower triangular
      // x is overwritten
      if (x.Stride == 1)
      {
        Array1D<double> arrX = new Array1D<double>(x.Values, x.Offset);
        for (int j = 0; j < n; j++)
          arrX[j] = BlasKernels<double>.Dot(n - j, arrX.From(j), a.ColumnFrom(j, j));
      }
      else
      {
        for (int j = 0; j < n; j++)
          x[j] = BlasKernels<double>.Dot(n - j, x.From(j), a.ColumnFrom(j, j));
      }
    }

    /// <summary>
    /// Unit diagonal: x[j] is kept and the dot product over the n - j - 1 entries below the
    /// diagonal is added; the last entry of x is not changed.
    /// </summary>
    private static void LowerTransposeComputeInPlace2(int n, Array2D<double> a, ArraySlice<double> x)
    {
      // Compute a'*x for a lower triangular with unit diagonal
      // x is overwritten
      if (x.Stride == 1)
      {
        Array1D<double> arrX = new Array1D<double>(x.Values, x.Offset);
        for (int j = 0; j < n - 1; j++)
          arrX[j] = arrX[j] + BlasKernels<double>.Dot(n - j - 1, arrX.From(j + 1), a.ColumnFrom(j + 1, j));
      }
      else
      {
        for (int j = 0; j < n - 1; j++)
          x[j] = x[j] + BlasKernels<double>.Dot(n - j - 1, x.From(j + 1), a.ColumnFrom(j + 1, j));
      }
    }
    #endregion
    #endregion
  }
}
