using System;

namespace Extreme.Mathematics.Curves
{
  /// <summary>
  /// Represents a polynomial.
  /// </summary>
  /// <remarks>
  /// <para>
  /// A polynomial is a linear combination of the form
  /// <code>
  /// f(x) = a_0 + a_1*x + a_2*x^2 +...+ a_n*x^n
  /// </code>
  /// f(x) is a polynomial function of degree n.
  /// </para>
  /// <para>
  /// The degree is kept equal to the largest index of a nonzero coefficient.
  /// </para>
  /// </remarks>
  [Serializable()]
  public abstract class PolynomialBase : LinearCombination
  {
  /// <summary>
  /// Largest index of a nonzero coefficient, or zero when all coefficients are zero; it can be less
  /// than Parameters.Count - 1.
  /// </summary>
  int degree;

    #region Constructors

    /// <summary>
    /// Initializes a new instance of the polynomial class.
    /// </summary>
    /// <param name="parameters">The coefficients of the polynomial.</param>
    protected PolynomialBase(double[] parameters)
      : base(parameters, true)
    {
      // A null array leaves the degree at zero and skips Reduce, which would index the parameters.
      if (Object.ReferenceEquals(parameters, null))
        return;
      // Starts at the highest index and lets Reduce lower it past trailing zeros. Coefficients {1,
      // 2, 0, 0} give degree 1.
      this.degree = parameters.Length - 1;
      Reduce();
    }

    /// <summary>
    /// For deserialization.
    /// </summary>
    internal PolynomialBase(double[] parameters, bool readOnly)
      : base(parameters, readOnly)
    {
      // Unlike the protected constructor, this one does not tolerate a null array.
      this.degree = parameters.Length - 1;
      Reduce();
    }

    /// <summary>
    /// <preliminary>
    /// For internal use.
    /// </preliminary>
    /// </summary>
    protected PolynomialBase(int parameterCount)
      : base(parameterCount)
    { }

    #endregion

    #region Protected implementation of abstract methods

    /// <summary>
    /// Defines the actions to be performed when a parameter has been changed.
    /// </summary>
    /// <param name="index">The index of the parameter.</param>
    /// <param name="value">The new value of the parameter.</param>
    protected internal override void OnParameterChanged(int index, double value)
    {
      // Keeps the degree invariant with a single parameter change: a nonzero above the degree
      // raises it, and zeroing the leading coefficient scans downward. Changes below the degree
      // leave it as is.
      if (index > degree && value != 0.0)
        this.degree = index;
      else if (index == degree && value == 0.0)
        Reduce();
    }
    #endregion

    #region Public properties

    /// <summary>
    /// Gets the degree of the polynomial.
    /// </summary>
    /// <remarks>
    /// If all coefficients are zero, the degree is zero by convention.
    /// </remarks>
    public int Degree
    {
    get { return this.degree; }
    }
    #endregion

    #region Protected helper methods

    /// <summary>
    /// Reduces the degree of the polynomial by monitoring the coefficients that are
    /// nonzero.
    /// </summary>
    /// <remarks>
    /// This is used internally to assure that the order is equal to the largest
    /// index of a nonzero coefficient.
    /// </remarks>
    protected void Reduce()
    {
      // A tolerance of zero drops only exact zeros.
      Reduce(0.0);
    }

    /// <summary>
    /// Reduces the degree of the polynomial by monitoring the coefficients that are
    /// greater than a threshold.
    /// </summary>
    /// <param name="tolerance">The threshold.</param>
    /// <remarks>
    /// This is used internally to assure that the order is equal to the largest
    /// index of a coefficient that is great than the given tolerance.
    /// </remarks>
    protected void Reduce(double tolerance)
    {
      // Scans downward only from the current degree, so it can never raise the degree; nonzeros
      // above it must already be accounted for.
      int n = degree;
      // Stops at index 0, so an all-zero polynomial has degree 0.
      while (n > 0 && Math.Abs(Parameters[n]) <= tolerance)
        n--;
      this.degree = n;
    }
    #endregion
  }
}
