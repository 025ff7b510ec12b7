/*
 * Low-level loops over vectors stored as a backing array with an offset. An Array1D is walked one
 * entry at a time, and an ArraySlice also carries a Stride. Kernels exist for complex doubles,
 * real doubles and any element type, and they scale, fill, copy, swap, add, accumulate a multiple,
 * take dot products and apply plane rotations. Each reads Values, Offset and Stride once and then
 * walks raw indices. Several slice overloads hand a unit-stride slice to the contiguous overload,
 * and the combined real kernels call simpler ones when a coefficient is 1. No kernel checks
 * lengths: callers must make sure n entries exist from each offset at the given stride.
 */
using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;

namespace Extreme
{
  /// <summary>
  /// Overloads share short names and differ only in argument types. Here an Array1D is indexed
  /// Offset, Offset+1, … and an ArraySlice is indexed Offset, Offset+Stride, …
  /// </summary>
  static class ArrayKernels
  {
    #region (DoubleComplex r, Array1D<DoubleComplex> x)
    /// <summary>
    /// Scales n contiguous complex entries in place by r. A factor of one leaves the data
    /// untouched, so only other factors cost a multiply per entry.
    /// </summary>
    public static void O(int n, DoubleComplex r, Array1D<DoubleComplex> x)
    {
      DoubleComplex[] xv = x.Values;
      int xi = x.Offset;

      // A zero factor clears the range with Array.Clear rather than multiplying, so entries
      // holding NaN or infinity also end up cleared; multiplying them by zero would give NaN.
      if (r == DoubleComplex.Zero)
        Array.Clear(xv, xi, n);
      else if (r != DoubleComplex.One)
        for (int i = 0; i < n; i++)
          xv[xi + i] = DoubleComplexOperations.Multiply(xv[xi + i], r);
    }

    /// <summary>
    /// Strided form of the same scaling. It returns before touching the slice when r is one, and
    /// rewraps a unit-stride slice as an Array1D so the contiguous path, including Array.Clear, is
    /// used.
    /// </summary>
    public static void O(int n, DoubleComplex r, ArraySlice<DoubleComplex> x)
    {
      if (r == DoubleComplex.One)
        return;

      DoubleComplex[] xv = x.Values;
      int xi = x.Offset;

      if (x.Stride == 1)
        O(n, r, new Array1D<DoubleComplex>(x.Values, x.Offset));
      else
      {
        int xd = x.Stride;

        // For non-unit strides, zero is written explicitly at each Offset + i*Stride instead of
        // multiplying, for the same NaN reason as the contiguous case.
        if (r == DoubleComplex.Zero)
          for (int i = 0; i < n; i++)
            xv[(xi + i * xd)] = DoubleComplex.Zero;
        else
          for (int i = 0; i < n; i++)
            xv[xi + i * xd] *= r;
      }
    }
    #endregion

    #region (int n, ArraySlice<DoubleComplex> x, Array1D<DoubleComplex> y)
    /// <summary>
    /// Unconjugated complex dot product of a strided x with a contiguous y. The loop counter walks
    /// y from its offset while xi moves by x's stride, so step k pairs x[Offset + k*Stride] with
    /// y[Offset + k]. Returns Zero when n is 0.
    /// </summary>
    public static DoubleComplex O(int n, ArraySlice<DoubleComplex> x, Array1D<DoubleComplex> y)
    {
      DoubleComplex[] xv = x.Values;
      int xi = x.Offset;
      int xd = x.Stride;

      DoubleComplex[] yv = y.Values;
      int yi = y.Offset;
      int yn = yi + n;

      DoubleComplex res = DoubleComplex.Zero;
      for (int i = yi; i < yn; i++)
      {
        res = DoubleComplexOperations.Add(res, DoubleComplexOperations.Multiply(xv[xi], yv[i]));
        xi += xd;
      }

      return res;
    }

    // back compatibility
    public static DoubleComplex V(int n, Array1D<DoubleComplex> x, ArraySlice<DoubleComplex> y) { return O(n, y, x); }
    #endregion

    #region (int n, Array1D<DoubleComplex> x, Array1D<DoubleComplex> y)
    /// <summary>
    /// Contiguous complex dot product that keeps the two running sums as plain doubles instead of
    /// building a DoubleComplex per step. The return value of the three-argument Multiply goes into
    /// the first sum and its out value into the second, and the pair becomes the result only at the
    /// end.
    /// </summary>
    public static DoubleComplex O(int n, Array1D<DoubleComplex> x, Array1D<DoubleComplex> y)
    {
      DoubleComplex[] xv = x.Values;
      int xi = x.Offset;

      DoubleComplex[] yv = y.Values;
      int yi = y.Offset;
      int yn = yi + n;

      double resr = 0;
      double rese = 0;
      for (int i = yi; i < yn; i ++)
      {
        double x2;
        // xi++ moves x in lockstep with i, so both vectors advance one entry per iteration.
        resr += DoubleComplexOperations.Multiply(xv[xi++], yv[i], out x2);
        rese += x2;
      }

      return new DoubleComplex(resr, rese);
    }
    #endregion

    #region (int n, ArraySlice<DoubleComplex> x, ArraySlice<DoubleComplex> y)
    /// <summary>
    /// Both operands are strided. The stop index is y's offset plus n times y's stride, and the
    /// loop ends when yi equals it exactly. Example: offset 2, stride 3, n 4 visits 2, 5, 8, 11 and
    /// stops at 14.
    /// </summary>
    public static DoubleComplex V(int n, ArraySlice<DoubleComplex> x, ArraySlice<DoubleComplex> y)
    {
      DoubleComplex[] xv = x.Values;
      int xi = x.Offset;
      int xd = x.Stride;

      DoubleComplex[] yv = y.Values;
      int yi = y.Offset;
      int yd = y.Stride;

      int n2 = yi + n * yd;
      DoubleComplex res = DoubleComplex.Zero;
      while (yi != n2)
      {
        res = DoubleComplexOperations.Add(res, DoubleComplexOperations.Multiply(xv[xi], yv[yi]));
        xi += xd;
        yi += yd;
      }

      return res;
    }
    #endregion

    #region Conjugate dot
    /// <summary>
    /// Conjugating dot product of strided x against contiguous y, summed in two doubles like the
    /// contiguous unconjugated kernel. Every kernel in this region passes x's element as the first
    /// argument to ConjugateMultiply, so swapping the vectors changes which one that call receives
    /// first.
    /// </summary>
    public static DoubleComplex Z(int n, ArraySlice<DoubleComplex> x, Array1D<DoubleComplex> y)
    {
      DoubleComplex[] xv = x.Values;
      int xi = x.Offset;
      int xd = x.Stride;

      DoubleComplex[] yv = y.Values;
      int yi = y.Offset;
      int yn = yi + n;

      double resr = 0;
      double rese = 0;
      for (int i = yi; i < yn; i++)
      {
        double x2;
        resr += DoubleComplexOperations.ConjugateMultiply(xv[xi], yv[i], out x2);
        rese += x2;
        xi += xd;
      }

      return new DoubleComplex(resr, rese);
    }

    /// <summary>
    /// Mirror of the previous kernel with the contiguous vector as x. The loop runs over x's
    /// indices while y moves by its stride, and x's element is still passed first.
    /// </summary>
    public static DoubleComplex AB(int n, Array1D<DoubleComplex> x, ArraySlice<DoubleComplex> y)
    {
      DoubleComplex[] xv = x.Values;
      int xi = x.Offset;
      int xn = xi + n;

      DoubleComplex[] yv = y.Values;
      int yi = y.Offset;
      int yd = y.Stride;

      double resr = 0;
      double rese = 0;
      for (int i = xi; i < xn; i++)
      {
        double x2;
        resr += DoubleComplexOperations.ConjugateMultiply(xv[i], yv[yi], out x2);
        rese += x2;
        yi += yd;
      }

      return new DoubleComplex(resr, rese);
    }

    /// <summary>
    /// Both vectors are contiguous: one loop counter for y, with xi incremented inside the index
    /// expression.
    /// </summary>
    public static DoubleComplex Z(int n, Array1D<DoubleComplex> x, Array1D<DoubleComplex> y)
    {
      DoubleComplex[] xv = x.Values;
      int xi = x.Offset;

      DoubleComplex[] yv = y.Values;
      int yi = y.Offset;
      int yn = yi + n;

      double resr = 0;
      double rese = 0;
      for (int i = yi; i < yn; i++)
      {
        double x2;
        resr += DoubleComplexOperations.ConjugateMultiply(xv[xi++], yv[i], out x2);
        rese += x2;
      }

      return new DoubleComplex(resr, rese);
    }

    /// <summary>
    /// Both vectors are strided. Unlike the other conjugating kernels, this one sums DoubleComplex
    /// values through Add and the two-argument ConjugateMultiply. It stops when yi reaches y's
    /// Offset + n*Stride.
    /// </summary>
    public static DoubleComplex AB(int n, ArraySlice<DoubleComplex> x, ArraySlice<DoubleComplex> y)
    {
      DoubleComplex[] xv = x.Values;
      int xi = x.Offset;
      int xd = x.Stride;

      DoubleComplex[] yv = y.Values;
      int yi = y.Offset;
      int yd = y.Stride;

      int n2 = yi + n * yd;
      DoubleComplex res = DoubleComplex.Zero;
      while (yi != n2)
      {
        res = DoubleComplexOperations.Add(res, DoubleComplexOperations.ConjugateMultiply(xv[xi], yv[yi]));
        xi += xd;
        yi += yd;
      }

      return res;
    }
    #endregion

    #region .AddTo()
    /// <summary>
    /// Adds y into x entry by entry, overwriting x. The four overloads in this region differ only
    /// in which operand is strided.
    /// </summary>
    public static void doy(int n, Array1D<DoubleComplex> x, Array1D<DoubleComplex> y)
    {
      DoubleComplex[] xv = x.Values;
      int xi = x.Offset;
      DoubleComplex[] yv = y.Values;
      int yi = y.Offset;
      int xn = xi + n;
      for (int i = xi; i < xn; i++)
        xv[i] += yv[yi++];
    }

    /// <summary>
    /// x is strided and y is contiguous: the loop runs over y's n indices and moves xi by x's
    /// stride. The local named yd holds y's end index, not a stride.
    /// </summary>
    public static void dow(int n, ArraySlice<DoubleComplex> x, Array1D<DoubleComplex> y)
    {
      DoubleComplex[] xv = x.Values;
      int xi = x.Offset;
      int xd = x.Stride;
      DoubleComplex[] yv = y.Values;
      int yi = y.Offset;
      int yd = yi + n;
      for (int i = yi; i < yd; i++)
      {
        xv[xi] += yv[i];
        xi += xd;
      }
    }

    /// <summary>
    /// x is contiguous and y is strided: the loop runs over x and steps yi by y's stride.
    /// </summary>
    public static void dox(int n, Array1D<DoubleComplex> x, ArraySlice<DoubleComplex> y)
    {
      DoubleComplex[] xv = x.Values;
      int xi = x.Offset;
      DoubleComplex[] yv = y.Values;
      int yi = y.Offset;
      int yd = y.Stride;
      int xn = xi + n;
      for (int i = xi; i < xn; i++)
      {
        xv[i] += yv[yi];
        yi += yd;
      }
    }

    /// <summary>
    /// Both vectors are strided. The end is x's Offset + n*Stride, and the loop stops when xi
    /// equals it.
    /// </summary>
    public static void doz(int n, ArraySlice<DoubleComplex> x, ArraySlice<DoubleComplex> y)
    {
      DoubleComplex[] xv = x.Values;
      int xi = x.Offset;
      int xd = x.Stride;
      DoubleComplex[] yv = y.Values;
      int yi = y.Offset;
      int yd = y.Stride;
      int xn = xi + n * xd;
      while (xi != xn)
      {
        xv[xi] += yv[yi];
        xi += xd;
        yi += yd;
      }
    }
    #endregion

    #region .Multiply(x, y, a, [z])
    // Double-precision
    public static void O(int n, Array1D<DoubleComplex> x, DoubleComplex a, Array1D<DoubleComplex> y)
    {
      DoubleComplex[] yv = y.Values;
      int yi = y.Offset;
      DoubleComplex[] xv = x.Values;
      int xi = x.Offset;
      int xn = xi + n;

      // Computes x[i] += a*y[i] with the complex product written out: real part aRe*yRe - aIm*yIm,
      // imaginary part aRe*yIm + aIm*yRe. The locals named xvRe and xvIm hold y's parts, while zRe
      // and zIm hold x's old value. Example: a = i, y = 2, x = 1 gives 1 + 2i.
      double aRe = a.Re;
      double aIm = a.Im;
      for (int i = xi; i < xn; i++)
      {
        double xvRe = yv[yi].Re;
        double xvIm = yv[yi].Im;
        yi++;
        double zRe = xv[i].Re;
        double zIm = xv[i].Im;
        xv[i] = new DoubleComplex(zRe + aRe * xvRe - aIm * xvIm,
                                  zIm + aRe * xvIm + aIm * xvRe);
      }
    }

    /// <summary>
    /// Strided x with contiguous y: the same x += a*y update, here through the DoubleComplex
    /// operators, with xi moving by x's stride.
    /// </summary>
    public static void O(int n, ArraySlice<DoubleComplex> x, DoubleComplex a, Array1D<DoubleComplex> y)
    {
      DoubleComplex[] yv = y.Values;
      int yi = y.Offset;
      DoubleComplex[] xv = x.Values;
      int xi = x.Offset;
      int xd = x.Stride;
      int yn = yi + n;

      for (int i = yi; i < yn; i++)
      {
        xv[xi] += a * yv[i];
        xi += xd;
      }
    }

    /// <summary>
    /// Contiguous x with strided y. It expands the product by hand like the all-contiguous
    /// overload, reading x's old parts inside the constructor call before the new value is stored.
    /// </summary>
    public static void V(int n, Array1D<DoubleComplex> x, DoubleComplex a, ArraySlice<DoubleComplex> y)
    {
      DoubleComplex[] yv = y.Values;
      int yi = y.Offset;
      int yd = y.Stride;
      DoubleComplex[] xv = x.Values;
      int xi = x.Offset;
      int xn = xi + n;

      double aRe = a.Re;
      double aIm = a.Im;

      for (int i = xi; i < xn; i++)
      {
        double ar = yv[yi].Re;
        double ai = yv[yi].Im;
        xv[i] = new DoubleComplex(xv[i].Re + aRe * ar - aIm * ai,
                                  xv[i].Im + aRe * ai + aIm * ar);
        yi += yd;
      }
    }

    /// <summary>
    /// Both vectors are strided. xi advances in the loop header and the loop stops when xi equals
    /// x's Offset + n*Stride.
    /// </summary>
    public static void V(int n, ArraySlice<DoubleComplex> x, DoubleComplex a, ArraySlice<DoubleComplex> y)
    {
      DoubleComplex[] yv = y.Values;
      int yi = y.Offset;
      int yd = y.Stride;
      DoubleComplex[] xv = x.Values;
      int xi = x.Offset;
      int xd = x.Stride;
      int xn = xi + n * xd;

      for (; xi != xn; xi += xd)
      {
        xv[xi] += a * yv[yi];
        yi += yd;
      }
    }
    #endregion

    #region FromArray, ToArray
    /// <summary>
    /// Builds an ArraySlice over x, passing xi and the third argument straight to its constructor.
    /// </summary>
    public static ArraySlice<A> O<A>(A[] x, int xi, int n)
    {
      return new ArraySlice<A>(x, xi, n);
    }

    public static Array1D<A> O<A>(A[] x, int xi)
    {
      return new Array1D<A>(x, xi);
    }
    #endregion

    #region Copy
    /// <summary>
    /// Fills n consecutive entries from Offset with r. Nothing is written when n is zero or less.
    /// </summary>
    public static void O<A>(int n, A r, Array1D<A> x)
    {
      A[] xv = x.Values;
      int xi = x.Offset;
      for (int i = 0; i < n; i++)
        xv[xi + i] = r;
    }

    /// <summary>
    /// Strided fill. A unit stride is rewrapped as an Array1D and sent to the contiguous fill;
    /// otherwise entry i goes to Offset + i*Stride.
    /// </summary>
    public static void O<A>(int n, A r, ArraySlice<A> x)
    {
      A[] xv = x.Values;
      int xi = x.Offset;

      if (x.Stride == 1)
        O(n, r, new Array1D<A>(x.Values, x.Offset));
      else
      {
        int xd = x.Stride;

        for (int i = 0; i < n; i++)
          xv[xi + i * xd] = r;
      }
    }

    /// <summary>
    /// Copies strided x into contiguous y. The counter ei runs from -n up to 0 while yi is preset
    /// to y.Offset + n, so yi + ei walks y from its offset. Example: n 3, offset 5 gives yi 8, and
    /// the writes land at 5, 6 and 7. Because the loop ends only when ei reaches 0, it expects n of
    /// zero or more.
    /// </summary>
    public static void O<A>(int n, ArraySlice<A> x, Array1D<A> y)
    {
      int ei = -n;
      int yi = y.Offset - ei;
      int xi = x.Offset;
      int xd = x.Stride;

      A[] xv = x.Values;
      A[] yv = y.Values;

      while (ei != 0)
      {
        yv[yi + ei] = xv[xi];
        ei++;
        xi += xd;
      }
    }

    /// <summary>
    /// Reverse direction: contiguous x into strided y, with the same negative counter now
    /// offsetting into x.
    /// </summary>
    public static void V<A>(int n, Array1D<A> x, ArraySlice<A> y)
    {
      int ei = -n;
      int xi = x.Offset - ei;
      int yi = y.Offset;
      int yd = y.Stride;


      A[] xv = x.Values;
      A[] yv = y.Values;

      while (ei != 0)
      {
        yv[yi] = xv[xi + ei];
        ei++;
        yi += yd;
      }
    }


    /// <summary>
    /// Contiguous-to-contiguous copy in increasing index order. That order decides the result when
    /// both vectors wrap the same array with overlapping ranges.
    /// </summary>
    public static void O<A>(int n, Array1D<A> x, Array1D<A> y)
    {
      A[] xv = x.Values;
      int xi = x.Offset;
      A[] yv = y.Values;
      int yi = y.Offset;
      int yn = yi + n;
      for (int i = yi; i < yn; i++)
        yv[i] = xv[xi++];
    }

    /// <summary>
    /// Strided-to-strided copy, driven by x's index until it equals x's Offset + n*Stride.
    /// </summary>
    public static void V<A>(int n, ArraySlice<A> x, ArraySlice<A> y)
    {
      int xd = x.Stride;
      int xn = x.Offset + n * xd;
      int yi = y.Offset;
      int yd = y.Stride;

      A[] xv = x.Values;
      A[] yv = y.Values;
      for (int xi = x.Offset; xi != xn; xi += xd)
      {
        yv[yi] = xv[xi];
        yi += yd;
      }
    }
    #endregion

    #region Swap
    /// <summary>
    /// Exchanges n entries of strided x and contiguous y through a temporary. It indexes y with the
    /// same count-up-to-zero scheme as the strided-to-contiguous copy.
    /// </summary>
    public static void Z<A>(int n, ArraySlice<A> x, Array1D<A> y)
    {
      int ei = -n;
      int yi = y.Offset - ei;
      int xi = x.Offset;
      int xd = x.Stride;

      A[] xv = x.Values;
      A[] yv = y.Values;

      while (ei != 0)
      {
        A temp = xv[xi];
        xv[xi] = yv[yi + ei];
        yv[yi + ei] = temp;
        ei++;
        xi += xd;
      }
    }

    /// <summary>
    /// The same exchange with roles reversed: the negative counter indexes contiguous x, and y
    /// moves by its stride.
    /// </summary>
    public static void AB<A>(int n, Array1D<A> x, ArraySlice<A> y)
    {
      int ei = -n;
      int xi = x.Offset - ei;
      int yi = y.Offset;
      int yd = y.Stride;

      A[] xv = x.Values;
      A[] yv = y.Values;

      while (ei != 0)
      {
        A temp = xv[xi + ei];
        xv[xi + ei] = yv[yi];
        yv[yi] = temp;
        ei++;
        yi += yd;
      }
    }

    /// <summary>
    /// Both vectors are contiguous; each pair is swapped in increasing index order.
    /// </summary>
    public static void Z<A>(int n, Array1D<A> x, Array1D<A> y)
    {
      A[] xv = x.Values;
      int xi = x.Offset;
      A[] yv = y.Values;
      int yi = y.Offset;
      int yn = yi + n;
      for (int i = yi; i < yn; i++)
      {
        A t = xv[xi];
        xv[xi++] = yv[i];
        yv[i] = t;
      }
    }

    /// <summary>
    /// Both vectors are strided, driven by x's index until it equals x's Offset + n*Stride.
    /// </summary>
    public static void AB<A>(int n, ArraySlice<A> x, ArraySlice<A> y)
    {
      int xd = x.Stride;
      int xn = x.Offset + n * xd;
      int yi = y.Offset;
      int yd = y.Stride;

      A[] xv = x.Values;
      A[] yv = y.Values;
      for (int xi = x.Offset; xi != xn; xi += xd)
      {
        A t = xv[xi];
        xv[xi] = yv[yi];
        yv[yi] = t;
        yi += yd;
      }
    }
    #endregion

    #region .MakeFinite()
    /// <summary>
    /// Overwrites each of the n entries with a marker: 0 where Elementary.IsFinite reports the
    /// entry finite, NaN otherwise. The original numbers are not kept.
    /// </summary>
    public static void O(int n, Array1D<double> x)
    {
      double[] xv = x.Values;
      int xi = x.Offset;

      for (int i = 0; i < n; i++)
      {
        double y = xv[xi + i];
        xv[xi + i] = Elementary.IsFinite(y) ? 0 : double.NaN;
      }
    }

    /// <summary>
    /// Strided version. A unit stride goes to the contiguous overload; otherwise it visits Offset +
    /// i*Stride.
    /// </summary>
    public static void O(int n, ArraySlice<double> x)
    {
      double[] xv = x.Values;
      int xi = x.Offset;

      if (x.Stride == 1)
        O(n, new Array1D<double>(x.Values, x.Offset));
      else
      {
        int xd = x.Stride;

        for (int i = 0; i < n; i++)
        {
          double v = xv[xi + i * xd];
          xv[xi + i * xd] = Elementary.IsFinite(v) ? 0 : double.NaN;
        }
      }
    }
    #endregion

    #region .Multiply(int n, Array1D<double> x, double r)
    /// <summary>
    /// Real scaling with the same three cases as the complex kernel: clear on 0, nothing on 1,
    /// multiply otherwise.
    /// </summary>
    public static void O(int n, double r, Array1D<double> x)
    {
      double[] xv = x.Values;
      int xi = x.Offset;

      // Clearing instead of multiplying makes NaN and infinite entries 0 as well, since 0*NaN
      // would stay NaN.
      if (r == 0)
        Array.Clear(xv, xi, n);
      else if (r != 1)
        for (int i = 0; i < n; i++)
          xv[xi + i] *= r;
    }

    /// <summary>
    /// Strided real scaling. Factor 1 returns at once, a unit stride goes to the contiguous
    /// overload, and factor 0 calls the generic fill with 0, again avoiding 0*NaN.
    /// </summary>
    public static void O(int n, double r, ArraySlice<double> x)
    {
      double[] xv;
      int xi, xd, xi2, xi3;

      if (r == 1)
        return;

      xv = x.Values;
      xi = x.Offset;

      if (x.Stride == 1)
        O(n, r, new Array1D<double>(xv, xi));
      else
      {
        xd = x.Stride;

        if (r == 0)
          O<double>(n, 0, x);
        else
        {
          // xi2 holds the stride and xi3 the end index Offset + n*Stride. The loop stops when xi
          // equals xi3; for example, offset 1, stride 4, n 2 scales indices 1 and 5.
          xi2 = xd;
          xi3 = xi + n * xi2;
          for (; xi != xi3; xi += xi2)
            xv[xi] *= r;
        }
      }
    }
    #endregion

    #region Dot
    /// <summary>
    /// Real dot product of strided x with contiguous y, summed left to right in one double. The
    /// result is 0 when n is zero.
    /// </summary>
    public static double O(int n, ArraySlice<double> x, Array1D<double> y)
    {
      double[] xv = x.Values;
      int xi = x.Offset;
      int xd = x.Stride;

      double[] yv = y.Values;
      int yi = y.Offset;
      int yn = yi + n;

      double res = 0;
      for (int i = yi; i < yn; i++)
      {
        res += xv[xi] * yv[i];
        xi += xd;
      }

      return res;
    }

    // back compatibility
    public static double V(int n, Array1D<double> x, ArraySlice<double> y) { return O(n, y, x); }


    /// <summary>
    /// Both vectors are contiguous; x's index is advanced inside the multiply expression.
    /// </summary>
    public static double O(int n, Array1D<double> x, Array1D<double> y)
    {
      double[] xv = x.Values;
      int xi = x.Offset;

      double[] yv = y.Values;
      int yi = y.Offset;
      int yn = yi + n;

      double res = 0;
      for (int i = yi; i < yn; i++)
        res += xv[xi++] * yv[i];

      return res;
    }

    /// <summary>
    /// Both vectors are strided. y's index drives the loop and ends at y's Offset + n*Stride.
    /// </summary>
    public static double V(int n, ArraySlice<double> x, ArraySlice<double> y)
    {
      int yd = y.Stride;

      double[] xv = x.Values;
      int xi = x.Offset;
      int xd = x.Stride;

      double[] yv = y.Values;
      int yi = y.Offset;
      int yn = yi + n * yd;

      double res = 0;
      while (yi != yn)
      {
        res += xv[xi] * yv[yi];
        xi += xd;
        yi += yd;
      }

      return res;
    }
    #endregion

    #region .AddTo()
    /// <summary>
    /// Adds y into x with both vectors contiguous; the next three overloads cover the strided
    /// combinations.
    /// </summary>
    public static void Z(int n, Array1D<double> x, Array1D<double> y)
    {
      double[] xv = x.Values;
      int xi = x.Offset;
      double[] yv = y.Values;
      int yi = y.Offset;
      int xn = xi + n;
      for (int i = xi; i < xn; i++)
        xv[i] += yv[yi++];
    }

    /// <summary>
    /// x is strided and y is contiguous. As in the complex version, the local yd is y's end index,
    /// not a stride.
    /// </summary>
    public static void dpa(int n, ArraySlice<double> x, Array1D<double> y)
    {
      double[] xv = x.Values;
      int xi = x.Offset;
      int xd = x.Stride;
      double[] yv = y.Values;
      int yi = y.Offset;
      int yd = yi + n;
      for (int i = yi; i < yd; i++)
      {
        xv[xi] += yv[i];
        xi += xd;
      }
    }

    /// <summary>
    /// x is contiguous and y is strided; yi moves by y's stride.
    /// </summary>
    public static void dpb(int n, Array1D<double> x, ArraySlice<double> y)
    {
      double[] xv = x.Values;
      int xi = x.Offset;
      double[] yv = y.Values;
      int yi = y.Offset;
      int yd = y.Stride;
      int xn = xi + n;
      for (int i = xi; i < xn; i++)
      {
        xv[i] += yv[yi];
        yi += yd;
      }
    }

    /// <summary>
    /// Both vectors are strided, ending when xi equals x's Offset + n*Stride.
    /// </summary>
    public static void AB(int n, ArraySlice<double> x, ArraySlice<double> y)
    {
      double[] xv = x.Values;
      int xi = x.Offset;
      int xd = x.Stride;
      double[] yv = y.Values;
      int yi = y.Offset;
      int yd = y.Stride;
      int xn = xi + n * xd;
      while (xi != xn)
      {
        xv[xi] += yv[yi];
        xi += xd;
        yi += yd;
      }
    }
    #endregion

    #region .Multiply(x, y, a, [z])
    // Double-precision
    public static void O(int n, Array1D<double> x, double a, Array1D<double> y)
    {
      // Real x += a*y with both vectors contiguous. Unlike the scaling kernels, there is no
      // shortcut for a of 0 or 1, so every entry is read and written.
      double[] yv = y.Values;
      int yi = y.Offset;

      double[] xv = x.Values;
      int xi = x.Offset;
      int xn = xi + n;

      for (int i = xi; i < xn; i++)
        xv[i] += a * yv[yi++];
    }

    /// <summary>
    /// Strided x with contiguous y; y's index drives the loop.
    /// </summary>
    public static void O(int n, ArraySlice<double> x, double a, Array1D<double> y)
    {
      double[] yv = y.Values;
      int yi = y.Offset;

      double[] xv = x.Values;
      int xi = x.Offset;
      int xd = x.Stride;
      int yn = yi + n;

      for (int i = yi; i < yn; i++)
      {
        xv[xi] += a * yv[i];
        xi += xd;
      }
    }

    /// <summary>
    /// Contiguous x with strided y; x's index drives the loop.
    /// </summary>
    public static void V(int n, Array1D<double> x, double a, ArraySlice<double> y)
    {
      double[] yv = y.Values;
      int yi = y.Offset;
      int yd = y.Stride;

      double[] xv = x.Values;
      int xi = x.Offset;
      int xn = xi + n;

      for (int i = xi; i < xn; i++)
      {
        xv[i] += a * yv[yi];
        yi += yd;
      }
    }

    /// <summary>
    /// Both vectors are strided, ending when xi equals x's Offset + n*Stride.
    /// </summary>
    public static void V(int n, ArraySlice<double> x, double a, ArraySlice<double> y)
    {
      double[] yv = y.Values;
      int yi = y.Offset;
      int yd = y.Stride;

      double[] xv = x.Values;
      int xi = x.Offset;
      int xd = x.Stride;
      int xn = xi + n * xd;

      for (; xi != xn; xi += xd)
      {
        xv[xi] += a * yv[yi];
        yi += yd;
      }
    }
    #endregion

    #region .MultiplyThenAdd
    /// <summary>
    /// Computes x = a*x + b*y in place. When a is 1 this equals x += b*y, so it calls that overload
    /// and skips the multiply by a. Example: a 2, b 3, x 1, y 4 gives 14.
    /// </summary>
    public static void BB(int n, double a, Array1D<double> x, double b, Array1D<double> y)
    {
      if (a == 1)
      {
        O(n, x, b, y);
        return;
      }

      double[] yv = y.Values;
      int yi = y.Offset;

      double[] xv = x.Values;
      int xi = x.Offset;
      int xn = xi + n;
      for (int i = xi; i < xn; i++)
        xv[i] = a * xv[i] + b * yv[yi++];
    }

    /// <summary>
    /// Strided x with contiguous y; it uses the same a == 1 shortcut, here to the strided-x
    /// accumulate.
    /// </summary>
    public static void Z(int n, double a, ArraySlice<double> x, double b, Array1D<double> y)
    {
      if (a == 1)
      {
        O(n, x, b, y);
        return;
      }

      double[] yv = y.Values;
      int yi = y.Offset;

      double[] xv = x.Values;
      int xi = x.Offset;
      int xd = x.Stride;
      int yn = yi + n;
      for (int i = yi; i < yn; i++)
      {
        xv[xi] = a * xv[xi] + b * yv[i];
        xi += xd;
      }
    }

    /// <summary>
    /// Contiguous x with strided y; a == 1 goes to the matching accumulate overload.
    /// </summary>
    public static void AB(int n, double a, Array1D<double> x, double b, ArraySlice<double> y)
    {
      if (a == 1)
      {
        V(n, x, b, y);
        return;
      }

      double[] yv = y.Values;
      int yi = y.Offset;
      int yd = y.Stride;

      double[] xv = x.Values;
      int xi = x.Offset;
      int xn = xi + n;
      for (int i = xi; i < xn; i++)
      {
        xv[i] = a * xv[i] + b * yv[yi];
        yi += yd;
      }
    }

    /// <summary>
    /// Both vectors are strided. The loop runs while xi is at most the last element's index, Offset
    /// + (n-1)*Stride, rather than testing equality with an end index. Example: offset 0, stride 2,
    /// n 3 visits 0, 2 and 4.
    /// </summary>
    public static void CB(int n, double a, ArraySlice<double> x, double b, ArraySlice<double> y)
    {
      if (a == 1)
      {
        V(n, x, b, y);
        return;
      }

      double[] yv = y.Values;
      int yi = y.Offset;
      int yd = y.Stride;

      double[] xv = x.Values;
      int xi = x.Offset;
      int xd = x.Stride;
      int xn = xi + (n - 1) * xd;
      while (xi <= xn)
      {
        xv[xi] = a * xv[xi] + b * yv[yi];
        yi += yd;
        xi += xd;
      }
    }
    #endregion

    #region .MultiplyThenAddTo
    /// <summary>
    /// In one pass, adds a*y to x and returns the dot product of y with z; each y entry is read
    /// once into yy and used for both. x is written before z is read at the same step, so if x and
    /// z share entries the sum sees the updated values.
    /// </summary>
    public static double O(int n, ArraySlice<double> x, double a, ArraySlice<double> y, ArraySlice<double> z)
    {
      double[] yv = y.Values;
      int yi = y.Offset;
      int yd = y.Stride;

      double[] zv = z.Values;
      int zi = z.Offset;
      int zd = z.Stride;

      double[] xv = x.Values;
      int xi = x.Offset;
      int xd = x.Stride;
      int xn = xi + n * xd;

      double res = 0;
      while (xi != xn)
      {
        double yy = yv[yi];
        xv[xi] += a * yy;
        res += yy * zv[zi];
        yi += yd;
        zi += zd;
        xi += xd;
      }

      return res;
    }

    /// <summary>
    /// Rotates each pair (x[k], y[k]): new x = c*x + s*y, new y = c*y - s*x. Both old values are
    /// held in xx and yy before either is written. Example: c 0, s 1 turns (2, 5) into (5, -2).
    /// </summary>
    public static void DB(int n, Array1D<double> x, Array1D<double> y, double cosine, double sine)
    {
      double[] xv = x.Values;
      int xi = x.Offset;
      double[] yv = y.Values;
      int yi = y.Offset;
      int yn = yi + n;
      for (int i = yi; i < yn; i++)
      {
        double xx = xv[xi];
        double yy = yv[i];
        xv[xi] = cosine * xx + sine * yy;
        yv[i] = cosine * yy - sine * xx;
        xi++;
      }
    }

    /// <summary>
    /// Reuses the strided-x rotation by swapping the vectors and negating sine. With the slice y in
    /// the first role, it computes y' = c*y - s*x and x' = c*x + s*y, which is the same result as
    /// the all-contiguous rotation.
    /// </summary>
    public static void BB(int n, Array1D<double> x, ArraySlice<double> y, double cosine, double sine)
    { CB(n, y, x, cosine, -sine); }

    /// <summary>
    /// Strided x with contiguous y. y's index drives the loop, and both old values are saved before
    /// either write.
    /// </summary>
    public static void CB(int n, ArraySlice<double> x, Array1D<double> y, double cosine, double sine)
    {
      double[] xv = x.Values;
      int xi = x.Offset;
      int xd = x.Stride;
      double[] yv = y.Values;
      int yi = y.Offset;
      int yn = yi + n;
      for (int i = yi; i < yn; i++)
      {
        double xx = xv[xi];
        double yy = yv[i];
        xv[xi] = cosine * xx + sine * yy;
        yv[i] = cosine * yy - sine * xx;
        xi += xd;
      }
    }

    /// <summary>
    /// Both vectors are strided. The loop stops once y's index passes its last element, Offset +
    /// (n-1)*Stride, and x moves by its own stride in lockstep.
    /// </summary>
    public static void EB(int n, ArraySlice<double> x, ArraySlice<double> y, double cosine, double sine)
    {
      double[] xv = x.Values;
      int xi = x.Offset;
      int xd = x.Stride;
      double[] yv = y.Values;
      int yi = y.Offset;
      int yd = y.Stride;
      int yn = yi + (n - 1) * yd;
      while(yi <= yn)
      {
        double xx = xv[xi];
        double yy = yv[yi];
        xv[xi] = cosine * xx + sine * yy;
        yv[yi] = cosine * yy - sine * xx;
        xi += xd;
        yi += yd;
      }
    }
    #endregion
  }
}
