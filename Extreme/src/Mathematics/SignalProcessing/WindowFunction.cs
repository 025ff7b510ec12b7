using System;
using System.Linq;
using Extreme.Mathematics.LinearAlgebra.Complex;

namespace Extreme.Mathematics.SignalProcessing {
  /// <summary>
  /// Represents a window function used to smoothen out discontinuities.
  /// </summary>
  public class WindowFunction {
    private int length;
    Vector windowValues;

    /// <summary>
    /// Creates a new window function.
    /// </summary>
    /// <param name="length"></param>
    /// <param name="coefficientFunction"></param>
    /// <param name="sampling"></param>
    public WindowFunction(int length, Func<int, double> coefficientFunction, WindowSampling sampling) {
      // The window must hold at least one value; the coefficient rule is called with indices from
      // 0 up to length - 1.
      if (length <= 0) throw new ArgumentOutOfRangeException("length");
      if (coefficientFunction == null) throw new ArgumentNullException("coefficientFunction");

      this.length = length;
      // A periodic window evaluates the rule at every index. A symmetric window evaluates only the
      // first half and mirrors it, so the last value always equals the first.
      if (sampling == WindowSampling.Periodic) {
        // Create a periodic window.
        this.windowValues = Vector.Create(length, coefficientFunction);
      } else {
        // Creating a symmetric window.
        int half = (length + 1) / 2;
        this.windowValues = Vector.Create(length);
        // Worked example: length 5 gives half 3, so i = 0, 1, 2 fill indices 4, 3, 2. Length 4
        // gives half 2, so i = 0, 1 fill indices 3, 2.
        for (int i = 0; i < half; i++) {
          double coefficient = coefficientFunction(i);
          windowValues.SetValue(coefficient, i);
          int j = length - 1 - i;
          // When the length is odd, the middle index is its own mirror and is written only once.
          if (i != j) windowValues.SetValue(coefficient, length - 1 - i);
        }
      }
    }

    /// <summary>
    /// Gets the length of this window function.
    /// </summary>
    public int Length {
      get {
        return length;
      }
    }

    /// <summary>
    /// Applies the window to a signal vector.
    /// </summary>
    /// <param name="signal"></param>
    /// <returns></returns>
    public virtual Vector Multiply(Vector signal) {
      if (signal == null) throw new ArgumentNullException("signal");

      // The result always has the signal's length. Samples past the end of the window stay zero,
      // and a shorter signal uses only the leading part of the window.
      double[] resultValues = new double[signal.Length];
      int limit = Math.Min(windowValues.length, signal.length);
      for (int i = 0; i < limit; i++) {
        resultValues[i] = windowValues.GetValue(i) * signal.GetValue(i);
      }
      return Vector.Create(resultValues, true);
    }

    /// <summary>
    /// Applies the window to a signal vector.
    /// </summary>
    /// <param name="signal"></param>
    /// <returns></returns>
    public virtual ComplexVector Multiply(ComplexVector signal) {
      if (signal == null) throw new ArgumentNullException("signal");

      // Follows the same length rule as the real overload: the result has the signal's length,
      // with zeros past the window.
      var resultValues = new DoubleComplex[signal.Length];
      int limit = Math.Min(windowValues.length, signal.length);
      for (int i = 0; i < limit; i++) {
        resultValues[i] = windowValues.GetValue(i) * signal.GetValue(i);
      }
      return ComplexVector.Create(resultValues, true);
    }

    /// <summary>
    /// Gets this window function as a <see cref="Vector"/>.
    /// </summary>
    /// <returns></returns>
    public Vector ToVector() {
      // Returns a clone so callers cannot change the stored window values.
      return windowValues.Clone();
    }

    /// <summary>
    /// Gets the values of this window function as an array.
    /// </summary>
    /// <returns></returns>
    public double[] ToArray() {
      return windowValues.ToArray();
    }

    /// <summary>
    /// Gets the value of this window function at the specified index.
    /// </summary>
    /// <param name="index"></param>
    /// <returns></returns>
    public double this[int index] {
      get {
        // Indices outside the window read as zero, which matches how Multiply treats samples past
        // the window's end.
        if (index < 0 || index >= windowValues.Length) return default(double);
        else return windowValues[index];
      }
    }

    /// <summary>
    /// Overload of the * operator for multiplying a <see cref='WindowFunction'/> with a <see cref='Vector'/>.
    /// </summary>
    /// <param name="window"></param>
    /// <param name="signal"></param>
    /// <returns></returns>
    public static Vector operator *(WindowFunction window, Vector signal) {
      // Checked here because a null window would otherwise fail on the instance call without
      // naming the argument.
      if (window == null) throw new ArgumentNullException("window");
      if (signal == null) throw new ArgumentNullException("signal");

      return window.Multiply(signal);
    }

    /// <summary>
    /// Overload of the * operator for multiplying a <see cref='WindowFunction'/> with a <see cref='ComplexVector'/>.
    /// </summary>
    /// <param name="window"></param>
    /// <param name="signal"></param>
    /// <returns></returns>
    public static ComplexVector operator *(WindowFunction window, ComplexVector signal) {
      if (window == null) throw new ArgumentNullException("window");
      if (signal == null) throw new ArgumentNullException("signal");

      return window.Multiply(signal);
    }
  }
}
