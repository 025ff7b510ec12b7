using System;
using System.Security.Permissions;

namespace Extreme.Mathematics.Curves
{
  /// <summary>
  /// Represents a linear combination of objects in a function basis.
  /// </summary>
  /// <remarks>
  /// A linear combination of order n is a function f(x) of the form
  /// <para>
  /// f(x) = a_0*b_0(x) + a_1*b_1(x)+...+a_{n-1}*b_{n-1}(x)
  /// </para>
  /// <para>
  /// where b_0(x),...,b_{n-1}(x) are the elments of a function
  /// basis and a_0,...,a_{n-1} are real coefficients. This form is advantageous
  /// when fitting curves to data, as the least squares solution to the problem
  /// can be obtained very easily. Curve fitting, for example with the
  /// <see cref="Extreme.Mathematics.Curves.LinearCurveFitter" /> class, typically
  /// expects or produces a <b>LinearCombination</b>.
  /// The function basis can,
  /// for example, consist of the polynimials 1,x,x^2 up to x^n. Then
  /// the linear combination is an n-th order polynomial function of the
  /// form
  /// <code>
  /// f(x) = a_0 + a_1*x + a_2*x^2 +...+a_{n-1}*x^{n-1}
  /// </code>
  /// </remarks>
  /// <example>
  /// For a very simple example, create a <see cref="Extreme.Mathematics.Curves.FunctionBasis"/>
  /// instance that represents the polynomials <c>1, x, x^2</c>. Create a
  /// <b>LinearCombination</b> instance that represents the quadratic function
  /// <c>x^2 + 2*x + 3</c>:
  /// <code language="C#">
  /// Polynomial[] polynomials = new Polynomial[]{
  ///   new Polynomial(1.0),
  ///   new Polynomial(0.0, 1.0),
  ///   new Polynomial(0.0, 0.0, 1.0)
  /// };
  /// FunctionBasis basis = new FunctionBasis(polynomials);
  /// double[] coefficients = new double[]{ 3.0, 2.0, 1.0 };
  /// LinearCombination combination = new LinearCombination(basis, coefficients);
  /// Console.WriteLine("Value at x = 5: {0:f}",
  ///   combination.ValueAt(5.0)); // --> will show 38.0
  /// </code>
  /// </example>
  [Serializable]
  public partial class LinearCombination : Curve
  {
  /// <summary>
  /// The basis is not serialized, so an instance built by the deserialization constructor has a
  /// null basis until something else supplies one.
  /// </summary>
  [NonSerialized]
  FunctionBasis basis;

    #region Constructors

    /// <summary>
    /// For deserialization.
    /// </summary>
    internal LinearCombination(double[] parameters, bool readOnly)
      : base(parameters, readOnly)
    {
    }

    /// <summary>
    /// <preliminary>
    /// For internal use.
    /// </preliminary>
    /// </summary>
    internal LinearCombination(int parameterCount)
      : base(parameterCount)
    {
    }

    /// <summary>
    /// Initializes a new instance of the linear combination class.
    /// </summary>
    /// <param name="basis">The function basis that defines the linear combination.</param>
    /// <param name="coefficients">A vector of coefficients.</param>
    /// <remarks>
    /// By passing a <see cref="Extreme.Mathematics.Curves.FunctionBasis"/> instance as the first argument,
    /// the full definition of the linear combination function is given. You can
    /// obtain a function basis from a number of classes that represent
    /// common basis types. Among those are the <see cref="Extreme.Mathematics.Curves.Polynomial"/>,
    /// <see cref="Extreme.Mathematics.Curves.GaussianBasis"/>,
    /// <see cref="Extreme.Mathematics.Curves.ChebyshevBasis" />, and
    /// <see cref="Extreme.Mathematics.Curves.FourierBasis" /> classes.
    /// </remarks>
    /// <seealso cref="Extreme.Mathematics.Curves.FunctionBasis" />
    /// <example>
    /// For a very simple example, create a <see cref="Extreme.Mathematics.Curves.FunctionBasis"/>
    /// instance that represents the polynomials <c>1, x, x^2</c>. Create a
    /// <b>LinearCombination</b> instance that represents the quadratic function
    /// <c>x^2 + 2*x + 3</c>:
    /// <code language="C#">
    /// Polynomial[] polynomials = new Polynomial[]{
    ///   new Polynomial(1.0),
    ///   new Polynomial(0.0, 1.0),
    ///   new Polynomial(0.0, 0.0, 1.0)
    /// };
    /// FunctionBasis basis = new FunctionBasis(polynomials);
    /// double[] coefficients = new double[]{ 3.0, 2.0, 1.0 };
    /// LinearCombination combination = new LinearCombination(basis, coefficients);
    /// Console.WriteLine("Value at x = 5: {0:f}",
    ///   combination.ValueAt(5.0)); // --> will show 38.0
    /// </code>
    /// </example>
    public LinearCombination(FunctionBasis basis, double[] coefficients)
      : base(coefficients, true)
    {
      // The base constructor has already run with the coefficients, so these checks happen after
      // the parameters are stored; a null array reaches the base first.
      if (Object.ReferenceEquals(basis, null))
        throw new ArgumentNullException("basis");
      if (Object.ReferenceEquals(coefficients, null))
        throw new ArgumentNullException("coefficients");
      // Each coefficient pairs with one basis function by index, so the lengths must match
      // exactly; ValueAt and SlopeAt index the basis values with the coefficient count.
      if (basis.Length != coefficients.Length)
        throw new DimensionMismatchException(DimensionType.Length,
          "coefficients", DimensionType.Length, "basis");
      // The basis is shared by reference, not copied; Add compares bases by reference, so two
      // combinations are addable only if they hold the same basis object.
      this.basis = basis;
    }

    /// <summary>
    /// Initializes a new instance of the linear combination class.
    /// </summary>
    /// <param name="basis">The function basis that defines the linear combination.</param>
    /// <param name="coefficients">A vector of coefficients.</param>
    /// <remarks>
    /// By passing a <see cref="Extreme.Mathematics.Curves.FunctionBasis"/> instance as the first argument,
    /// the full definition of the linear combination function is given. You can
    /// obtain a function basis from a number of classes that represent
    /// common basis types. Among those are the <see cref="Extreme.Mathematics.Curves.Polynomial"/>,
    /// <see cref="Extreme.Mathematics.Curves.GaussianBasis"/>,
    /// <see cref="Extreme.Mathematics.Curves.ChebyshevBasis" />, and
    /// <see cref="Extreme.Mathematics.Curves.FourierBasis" /> classes.
    /// </remarks>
    /// <seealso cref="Extreme.Mathematics.Curves.FunctionBasis" />
    /// <example>
    /// For a very simple example, create a <see cref="Extreme.Mathematics.Curves.FunctionBasis"/>
    /// instance that represents the polynomials <c>1, x, x^2</c>. Create a
    /// <b>LinearCombination</b> instance that represents the quadratic function
    /// <c>x^2 + 2*x + 3</c>:
    /// <code language="C#">
    /// Polynomial[] polynomials = new Polynomial[]{
    ///   new Polynomial(1.0),
    ///   new Polynomial(0.0, 1.0),
    ///   new Polynomial(0.0, 0.0, 1.0)
    /// };
    /// FunctionBasis basis = new FunctionBasis(polynomials);
    /// double[] coefficients = new double[]{ 3.0, 2.0, 1.0 };
    /// LinearCombination combination = new LinearCombination(basis, coefficients);
    /// Console.WriteLine("Value at x = 5: {0:f}",
    ///   combination.ValueAt(5.0)); // --> will show 38.0
    /// </code>
    /// </example>
    public LinearCombination(FunctionBasis basis, Vector coefficients)
      : base(coefficients == null ? null : coefficients.ToArray(), true)
    {
      // The null check on coefficients runs after the base call, which has already been passed
      // null through the conditional above.
      if (Object.ReferenceEquals(basis, null))
        throw new ArgumentNullException("basis");
      if (Object.ReferenceEquals(coefficients, null))
        throw new ArgumentNullException("coefficients");
      // Same rule as the array overload: one coefficient per basis function.
      if (basis.Length != coefficients.Length)
        throw new DimensionMismatchException(DimensionType.Length,
          "coefficients", DimensionType.Length, "basis");
      this.basis = basis;
    }
    #endregion
    #region Public methods

    /// <summary>
    /// Returns a curve fitter for <b>LinearCombination</b> instances.
    /// </summary>
    /// <returns>A curve fitter instance.</returns>
    /// <remarks>
    /// Call this method to obtain an instance of <see cref="Extreme.Mathematics.Curves.LinearCurveFitter" />
    /// that is able to fit functions of this type to given data.
    /// </remarks>
    /// <seealso cref="Extreme.Mathematics.Curves.LinearCurveFitter" />
    public override CurveFitter GetCurveFitter()
    {
      // The fitter holds this instance as its curve, so fitting changes the coefficients of this
      // object rather than a copy.
      LinearCurveFitter fitter = new LinearCurveFitter();
      fitter.Curve = this;
      return fitter;
    }

    /// <summary>
    /// Returns the value of the linear combination function at the given value.
    /// </summary>
    /// <param name="x">The value at which to evaluate the linear combination.</param>
    /// <returns>The value at the given value.</returns>
    /// <example>
    /// For a very simple example, create a <see cref="Extreme.Mathematics.Curves.FunctionBasis"/>
    /// instance that represents the polynomials <c>1, x, x^2</c>. Create a
    /// <b>LinearCombination</b> instance that represents the quadratic function
    /// <c>x^2 + 2*x + 3</c>:
    /// <code language="C#">
    /// Polynomial[] polynomials = new Polynomial[]{
    ///   new Polynomial(1.0),
    ///   new Polynomial(0.0, 1.0),
    ///   new Polynomial(0.0, 0.0, 1.0)
    /// };
    /// FunctionBasis basis = new FunctionBasis(polynomials);
    /// double[] coefficients = new double[]{ 3.0, 2.0, 1.0 };
    /// LinearCombination combination = new LinearCombination(basis, coefficients);
    /// Console.WriteLine("Value at x = 5: {0:f}",
    ///   combination.ValueAt(5.0)); // --> will show 38.0
    /// </code>
    /// </example>
    public override double ValueAt(double x)
    {
      // Evaluates every basis function at x, then forms the dot product with the coefficients.
      // With basis 1, x, x^2 and coefficients 3, 2, 1 at x = 5: 3*1 + 2*5 + 1*25 = 38.
      Vector basisValues = basis.ValuesAt(x);
      double result = 0.0;
      for (int i = 0; i < Parameters.Count; i++)
        result += basisValues[i]*this[i];
      return result;
    }

    /// <summary>
    /// Returns the slope of the linear combination function at the given value.
    /// </summary>
    /// <param name="x">The value at which to evaluate the slope.</param>
    /// <returns>The slope of the function at the given value.</returns>
    /// <example>
    /// For a very simple example, create a <see cref="Extreme.Mathematics.Curves.FunctionBasis"/>
    /// instance that represents the polynomials <c>1, x, x^2</c>. Create a
    /// <b>LinearCombination</b> instance that represents the quadratic function
    /// <c>x^2 + 2*x + 3</c>:
    /// <code language="C#">
    /// Polynomial[] polynomials = new Polynomial[]{
    ///   new Polynomial(1.0),
    ///   new Polynomial(0.0, 1.0),
    ///   new Polynomial(0.0, 0.0, 1.0)
    /// };
    /// FunctionBasis basis = new FunctionBasis(polynomials);
    /// double[] coefficients = new double[]{ 3.0, 2.0, 1.0 };
    /// LinearCombination combination = new LinearCombination(basis, coefficients);
    /// Console.WriteLine("Slope at x = 5: {0:f}",
    ///   combination.SlopeAt(5.0)); // --> will show 12.0
    /// </code>
    /// </example>
    public override double SlopeAt(double x)
    {
      // The derivative of a linear combination is the same combination of the basis derivatives.
      // For the example at x = 5: 3*0 + 2*1 + 1*10 = 12.
      Vector derivatives = basis.DerivativesAt(x);
      double result = 0.0;
      for (int i = 0; i < Parameters.Count; i++)
        result += derivatives[i]*this[i];
      return result;
    }
    #endregion

    #region Public properties

    /// <summary>
    /// Gets or sets the coefficient of the linear combination at the given index.
    /// </summary>
    /// <param name="index">The index</param>
    /// <returns>The coefficient at the index.</returns>
    [System.Runtime.CompilerServices.IndexerName("Coefficient")]
    public virtual double this[int index]
    {
      // Reads and writes go through Parameters, so a read-only parameter set or a derived class's
      // change handling applies to indexer writes as well.
      get { return Parameters[index]; }
      set { Parameters[index] = value;}
    }

    /// <summary>
    /// Returns the basis of the linear combination.
    /// </summary>
    /// <remarks>
    /// Each linear combination is associated with a <see cref="Extreme.Mathematics.Curves.FunctionBasis" />.
    /// This property provides read-only access to the function basis of this
    /// instance.
    /// </remarks>
    public virtual FunctionBasis Basis
    {
    // Returns the shared basis instance, not a copy.
    get { return this.basis; }
    }

    #endregion

    #region Public arithmetic operations

    /// <summary>
    /// Adds the given linear combination to this instance.
    /// </summary>
    /// <param name="combination">A linear combination to add.</param>
    /// <returns>This instance (after being modified in place).</returns>
    public LinearCombination Add(LinearCombination combination)
    {
      // Modifies this instance in place; use the static Add for a new object.
      return Add(1.0, combination);
    }

    /// <summary>
    /// Subtracts (in place) a linear combination as specified by the operands.
    /// </summary>
    /// <param name="combination">
    /// The linear combination to subtract.
    /// </param>
    /// <returns>
    /// The modified (result) instance.
    /// </returns>
    public LinearCombination Subtract(LinearCombination combination)
    {
      // Subtraction is addition with factor -1, so the same basis check applies.
      return Add(-1.0, combination);
    }

    /// <summary>
    /// Adds (in place) a multiple of another linear combination to the present instance.
    /// </summary>
    /// <param name="factor">The factor for the other linear combination.</param>
    /// <param name="combination">
    /// 	<para>The linear combination to add. It must have
    ///   the same function basis as this instance.</para>
    /// </param>
    /// <returns>
    /// The modified (result) instance.
    /// </returns>
    public virtual LinearCombination Add(double factor, LinearCombination combination)
    {
      // Bases are compared by reference (no operator overload is shown), so two equal but distinct
      // basis objects are rejected.
      if (Object.ReferenceEquals(combination, null))
        throw new ArgumentNullException("combination");
      if (combination.Basis != basis)
        throw new ArgumentException(StringResources.GetString("onlyAddSameBasis"));

      // Declared outside the loops because both branches reuse it.
      int i;  // Loop counter.

      // The factor 1 branch skips the multiplication; both branches give the same sums.
      if (factor == 1.0)
        for (i = 0; i < combination.Parameters.Count; i++)
          Parameters[i] += combination.Parameters[i];
      else
        for (i = 0; i < combination.Parameters.Count; i++)
          Parameters[i] += factor*combination.Parameters[i];
      // Returns this so calls can be chained.
      return this;
    }

    /// <summary>
    /// Adds two linear combinations.
    /// </summary>
    /// <param name="combination1">The first linear combination.</param>
    /// <param name="combination2">The second linear combination.</param>
    /// <returns>The sum of the two linear combinations.</returns>
    public static LinearCombination Add(LinearCombination combination1,
      LinearCombination combination2)
    {
      // The result is a clone of the first operand, so neither argument is changed; the basis
      // check happens inside the instance Add.
      if (Object.ReferenceEquals(combination1, null))
        throw new ArgumentNullException("combination1");
      if (Object.ReferenceEquals(combination2, null))
        throw new ArgumentNullException("combination2");
      // The clone is cast back to LinearCombination; a derived type's clone keeps its own Add
      // override.
      LinearCombination result = (LinearCombination)combination1.Clone();
      result.Add(combination2);
      return result;
    }

    /// <summary>
    /// Subtracts one linear combination from another.
    /// </summary>
    /// <remarks>
    /// Linear combinations must have the same function basis to be
    /// addable.
    /// </remarks>
    /// <param name="combination1">The first linear combination.</param>
    /// <param name="combination2">The second linear combination.</param>
    /// <returns>The difference of the two linear combinations.</returns>
    public static LinearCombination Subtract(LinearCombination combination1,
      LinearCombination combination2)
    {
      if (Object.ReferenceEquals(combination1, null))
        throw new ArgumentNullException("combination1");
      if (Object.ReferenceEquals(combination2, null))
        throw new ArgumentNullException("combination2");
      // Checked here before cloning, unlike the static Add, which leaves the check to the instance
      // method.
      if (combination1.basis != combination2.basis)
        throw new ArgumentException(StringResources.GetString("onlyAddSameBasis"));

      // Cloning keeps the operands unchanged.
      LinearCombination result = (LinearCombination)combination1.Clone();
      result.Subtract(combination2);
      return result;
    }

    /// <summary>
    /// Computes the additive inverse of the given instance.
    /// </summary>
    /// <param name="combination">A linear combination.</param>
    /// <returns>The additive inverse of the instance.</returns>
    public static LinearCombination Negate(LinearCombination combination)
    {
      // Negation produces a new object; the argument is not modified.
      if (Object.ReferenceEquals(combination, null))
        throw new ArgumentNullException("combination");
      // Every coefficient is negated, so the result has the same basis and length.
      LinearCombination result = (LinearCombination)combination.Clone();
      for (int i = 0; i < result.Parameters.Count; i++)
        result.Parameters[i] = -result.Parameters[i];
      return result;
    }

    /// <summary>
    /// Multiplies the instance with a scalar.
    /// </summary>
    /// <remarks>
    /// This operation is commutative.
    /// </remarks>
    /// <param name="factor">The scalar to multiply by.</param>
    /// <param name="combination">A linear combination.</param>
    /// <returns>A linear combination which is the instance multiplied
    /// by the scalar.</returns>
    public static LinearCombination Multiply(double factor, LinearCombination combination)
    {
      // A zero factor gives a fresh combination over the same basis with all coefficients left at
      // their default of zero.
      if (Object.ReferenceEquals(combination, null))
        throw new ArgumentNullException("combination");
      if (factor == 0.0)
        return new LinearCombination(combination.basis);
      // The result gets a new parameter set on the same basis, so the original coefficients are
      // never touched.
      LinearCombination result = new LinearCombination(combination.basis);
      for (int i = 0; i < combination.Parameters.Count; i++)
        result.Parameters[i] = factor*combination.Parameters[i];
      return result;
    }

    /// <summary>
    /// Divides the linear combination by a scalar.
    /// </summary>
    /// <param name="combination">A linear combination.</param>
    /// <param name="factor">The value by which to divide.</param>
    /// <returns>A linear combination that is the quotient of the
    /// combination and the scalar.</returns>
    public static LinearCombination Divide(LinearCombination combination, double factor)
    {
      // Dividing by zero gives an infinite factor, so the coefficients become infinities or NaN;
      // no exception is thrown.
      return Multiply(1.0/factor, combination);
    }

    #endregion
  }
}
