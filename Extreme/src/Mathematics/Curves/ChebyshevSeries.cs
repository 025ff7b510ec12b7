using System;

namespace Extreme.Mathematics.Curves {
	/// <summary>Represents a Chebyshev series.</summary>
	/// <remarks>A Chebyshev series is a polynomial of the form <code>
	/// f(x) = a_0/2 + a_1*T1(t_x) + a_2*T2(t_x) + ... + a_n*T_n(t_x)
	/// </code>where the coefficients <c>a_i</c> are real and T_i is the i-th
	/// Chebyshev polynomial. The series is defined jointly by a set of
	/// coefficients and an interval on the x axis, which determines the
	/// map <c>t_x</c> of that interval onto <c>[-1, +1]</c>.
	/// <para>By default, the interval is <c>[-1, +1]</c>. You can change
	/// this to be over any interval using the
	/// <see cref="P:Extreme.Mathematics.Curves.ChebyshevSeries.LowerBound" /> and
	/// <see cref="P:Extreme.Mathematics.Curves.ChebyshevSeries.UpperBound" />
	/// properties.</para></remarks>
	[Serializable]
	public sealed class ChebyshevSeries : PolynomialBase {
		
		#region Private fields
		
		/// <summary>
		/// Interval mapped onto [-1, +1]; nothing checks that lower differs from upper, and equal
		/// bounds make ValueAt divide by zero.
		/// </summary>
		double lower;
		double upper;
		
		#endregion
    
    #region Constructors
    
    /// Initializes a new instance of the Chebyshev series class.
		/// <param name="degree">
		/// The order (degree) of the Chebyshev series.
		/// </param>
		/// <remarks>Basis polynomials have the interval <c>[-1 +1]</c>.</remarks>
		public ChebyshevSeries(int degree) : this(-1, 1, degree) {}

    /// <summary>Initializes a new instance of the Chebyshev series class.</summary>
    /// <param name="lowerBound"><para>The lower bound of the interval which is the domain of the basis
    /// functions.</para></param>
		/// <param name="upperBound"><para>The upper bound of the interval which is the domain of the basis
    /// functions.</para></param>
		/// <param name="degree"><para>The order (degree) of the Chebyshev series.</para></param>
		public ChebyshevSeries(double lowerBound, double upperBound, int degree) : base(Math.Min(degree, 2147483646) + 1) {
			// The coefficients are left at zero; the series has Parameters.Count = degree + 1.
			lower = lowerBound;
			upper = upperBound;
    }

		/// <summary>Initializes a new instance of the Chebyshev series class.</summary>
		/// <param name="coefficients">Coefficient vector.</param>
		/// <remarks>Basis polynomials have the interval <c>[-1 +1]</c>.</remarks>
		public ChebyshevSeries(double[] coefficients) : base(coefficients) {
			// The default interval makes the argument map the identity: (x + 1 + x - 1)/2 = x.
			lower = -1;
			upper = 1;
    }

    /// Initializes a new instance of the Chebyshev series class.
		/// <param name="lowerBound">
		/// The lower bound of the interval which is the domain of the basis
    /// functions.
		/// </param>
		/// <param name="upperBound">
		/// The upper bound of the interval which is the domain of the basis
    /// functions.
		/// </param>
		/// <param name="coefficients">
		/// Coefficient vector.
		/// </param>
		public ChebyshevSeries(double lowerBound, double upperBound, double[] coefficients) : base(coefficients) {
			// The base constructor accepts null without failing, so this overload needs its own
			// check.
			bool valid = !object.ReferenceEquals(coefficients, null);
			if (!valid) throw new ArgumentNullException("coefficients");
			lower = lowerBound;
			upper = upperBound;
    }
    #endregion
    #region Public properties
    /// <summary>
    /// Changing the bounds rescales the series without touching the coefficients.
    /// </summary>
    public double LowerBound {
			get { return lower; }
			set { lower = value; }
		}

		public double UpperBound {
			get { return upper; }
			set { upper = value; }
		}
		#endregion

		#region Public methods
		/// <summary>
		/// A new basis object is built on every call, so the reference comparison in
		/// LinearCombination.Add never matches for two series; ChebyshevSeries overrides Add for
		/// that reason.
		/// </summary>
		public override FunctionBasis Basis {
			get { return new ChebyshevBasis(lower, upper, Parameters.Count - 1); }
		}
		#endregion
		
		#region Private static methods

		/// <summary>
		/// Sums the coefficients of the polynomial using the iterative form of
		/// the Clenshaw scheme.
		/// </summary>
		/// <param name="z">The value at which to compute the series.</param>
		/// <param name="coefficients">The coefficients of the series.</param>
		/// <remarks>
		/// Although there is also a recursive form available for the Clenshaw
		/// scheme, it exceeds the stack size using typical series for n around
		/// 900.
		/// </remarks>
		internal static double Sum(double z, double[] coefficients) {
			// Uses the full array length, not the degree, so trailing zero coefficients are still
			// summed.
			return Sum(z, coefficients, coefficients.Length - 1);
		}

		/// <summary>
		/// Sums the coefficients of the polynomial using the iterative form of
		/// the Clenshaw scheme.
		/// </summary>
		/// <param name="z">The value at which to compute the series.</param>
		/// <param name="k">The coefficients of the series.</param>
		/// <param name="n">The order of the series.</param>
		/// <remarks>
		/// Although there is also a recursive form available for the Clenshaw
		/// scheme, it exceeds the stack size using typical series for n around
		/// 900.
		/// </remarks>
		internal static double Sum(double z, double[] k, int n) {
			// Handle exceptional cases.
			if (n == 0)
				return 0.5*k[0];

			// Clenshaw recurrence b_k = 2z*b_{k+1} - b_{k+2} + a_k, kept in variables rather than
			// recursion to bound stack use.
			double h;
			int h0;
			double h1;
			double h2;
			double num = 2 * z;

			/* Initialize. */
			h2 = k[n];
			h1 = 0;
			// Runs the recurrence down to index 1; the a_0 term is added last with weight one
			// half.
			h0 = n - 1;
			while (h0 > 0) {
				h = h2;
				h2 = num * h2 - h1 + k[h0];
				h1 = h;
				h0--;
			}
			// Final step f = z*b_1 - b_2 + a_0/2. With a = {2, 3} and z = 0.5: 0.5*3 - 0 + 1 =
			// 2.5.
			return z*h2 - h1 + 0.5*k[0];
		}

		internal static double Sum2(double z, double[] k, int n) {
			return Sum(2.0*z*z - 1.0, k, k.Length - 1);
		}

		internal static double Sum3(double z, double[] k, int n) {
			double z2 = 2.0 * z * z - 1;

			// Chebyshev polynomials T0 and T1.
			double Ta = 1.0;
			double Tb = z2;

			// Coefficients for T0 and T1.
			double C1 = z;

			// Next Chebyshev value T2.
			double T = 2*z*Tb - C1;

			double sum = k[0]*C1 + k[1]*T;

			for (int i = 2; i <= n; i++) {
				// Next Chebyshev value T_{n+1}
				double Tnext = 2*z2*Tb - Ta;
				// Coefficients for T0 and T1.
				C1 = T;
				T = 2*z*Tnext - C1;
				sum = sum + k[i]*T;
				Ta = Tb;
				Tb = Tnext;
			}

			return sum;
		}
		#endregion
		
		#region Public implementation of base class
		
		/// <summary>Returns the value of the polynomial at the specified value.</summary>
		/// <param name="x">
		/// The value at which to evaluate the polynomial.
		/// </param>
		/// <returns>
		/// The value of the polynomial at <c>x</c>.
		/// </returns>
		public override double ValueAt(double x) {
			// Maps x to t = (2x - lower - upper)/(upper - lower). On [0, 4], x = 3 gives t = 0.5.
			// Only terms up to Degree are summed.
			return Sum((x - lower + x - upper) / (upper - lower), Parameters.parameters, Degree);
		}

		public override double SlopeAt(double x) {
			// Builds the full derivative series for each call.
			return GetDerivative().ValueAt(x);
		}

		public override Curve GetDerivative() {
			// Handle special cases: order 0 and order 1.
			if (Degree == 0) {
				// A constant has zero derivative; the result uses the default interval.
				double[] zero = new double[1];
				return new ChebyshevSeries(zero);
			}

			// Chain rule factor dt/dx for the interval map.
			double scale = 2.0/(upper - lower);

			if (Degree == 1) {
				double[] one = new double[1];
				one[0] = scale * 2.0 * Parameters[1];
				return new ChebyshevSeries(one);
			}
			// General case: Compute the derivative.
			double[] result = new double[Degree];
			// Top two coefficients seed the downward recurrence c'_{i-1} = c'_{i+1} + 2i*a_i; the
			// array has one element fewer than the degree + 1 coefficients.
			result[Degree - 1] = scale * 2.0 * Degree * Parameters[Degree];
			result[Degree - 2] = scale * 2.0 * (Degree - 1) * Parameters[Degree - 1];
			for (int i = Degree - 2; i > 0; i--) {
				result[i - 1] = result[i + 1]
					+ scale * 2 * i * Parameters[i];
			}
			
			// Construct the derivative object.
			return new ChebyshevSeries(lower, upper, result);
		}

		/// <summary>
		/// Integrates over [lowerBound, upperBound], with the antiderivative built from the
		/// Chebyshev integration formula.
		/// </summary>
		public override double Integral(double lowerBound, double upperBound) {
			// Handle exceptional cases.
			int n = Degree;
			if (n == 0)
				return 0.5*Parameters[0]*(upperBound - lowerBound);
			
			// Fourier cosine coefficients of the antiderivative.
			double scale = 0.25 * (upper - lower);
			// The antiderivative has degree n + 1, so it needs n + 2 coefficients; index 0 stays 0
			// because the constant cancels in the difference.
			double[] coefficients = new double[n + 2];
			for (int i = 1; i < n; i++) {
				// Integration coefficient (a_{i-1} - a_{i+1})/(2i), scaled by half the interval
				// width for the change of variable.
				coefficients[i] = scale * (Parameters[i - 1] - Parameters[i + 1]) / i;
			}
			coefficients[n] = scale * Parameters[n - 1] / n;
			coefficients[n + 1] = scale * Parameters[n] / (n + 1);
			
			// Return the evaluation of the integral at the bounds.
			scale = 1 / (upper - lower);
			// Evaluates at the mapped bounds; the constant of integration cancels in the
			// difference.
			return Sum(2.0*scale*(upperBound - lower) - 1, coefficients, n + 1)
				- Sum(2.0*scale*(lowerBound - lower) - 1, coefficients, n + 1);
		}
		#endregion

		#region Static curve fitting
		/// <summary>
		/// Obtains the Chebyshev series that iterpolates the given function.
		/// </summary>
		/// <param name="function">
		/// The function to fit.
		/// </param>
		/// <param name="lowerBound">
		/// The lower bound of the interval on which the series will approximate
		/// the function.
		/// </param>
		/// <param name="upperBound">
		/// The upper bound of the interval on which the series will approximate
		/// the function.
		/// </param>
		/// <param name="degree">
		/// The degree of the interpolating Chebyshev series.
		/// </param>
		/// <returns>The Chebyshev series that interpolates the function at the Chebyshev nodes.</returns>
		public static ChebyshevSeries GetInterpolatingPolynomial(
			Func<double, double> function,
			double lowerBound, double upperBound, int degree) {
			// The license check runs before any argument validation.
			License.EnsureLicensed();
			bool valid = !object.ReferenceEquals(function, null);
			if (!valid) throw new ArgumentNullException("function");
			valid = degree >= 0;
			if (!valid) throw new ArgumentOutOfRangeException("degree");
			// An empty interval would make the half width zero and every node collapse to one
			// point.
			valid = lowerBound != upperBound;
			if (!valid) throw new ArgumentException(StringResources.GetString("chebyshevEmptyInterval"), "upperBound");

			double halfWidth = 0.5 * (upperBound - lowerBound);
			double center = 0.5 * (lowerBound + upperBound);
			// Node spacing for the degree + 1 Chebyshev zeros, cos(pi*(j + 0.5)/(degree + 1)).
			double step = Math.PI / (1 + degree);
			ChebyshevSeries series = new ChebyshevSeries(lowerBound, upperBound, degree);

			// Sample the function at the Chebyshev nodes.
			double[] values = new double[1 + degree];
			for (int j = 0; j <= degree; j++) {
				// Zeros of T_{degree+1} on [-1, 1], mapped linearly onto the interval below.
				double node = Math.Cos(step * (j + 0.5));
				values[j] = function(node * halfWidth + center);
			}

			// Compute the coefficients from the sampled values.
			double factor = 2.0 / (1 + degree);
			// Discrete cosine transform of the samples; because the series halves a_0, the same
			// factor 2/(degree + 1) works for every k.
			for (int k = 0; k <= degree; k++) {
				double sum = 0.0;
				for (int j = 0; j <= degree; j++)
					sum += values[j] * Math.Cos(step * k * (j + 0.5));
				// Writing through the indexer raises the degree as nonzero coefficients appear.
				series[k] = factor * sum;
			}
			return series;
		}
		
		public static ChebyshevSeries LeastSquaresFit(double[] xValues, double[] yValues, double lowerBound,
			double upperBound, int degree) {
      License.EnsureLicensed();
      bool valid = !object.ReferenceEquals(xValues, null);
      if (!valid) throw new ArgumentNullException("xValues");
      valid = !object.ReferenceEquals(yValues, null);
      if (!valid) throw new ArgumentNullException("yValues");
			int n = xValues.GetLength(0);
      valid = n == yValues.GetLength(0);
      if (!valid) ThrowHelper.ThrowDimensionMismatch("xValues", "yValues");
      // The degree must be less than the number of points so the fit has at least as many points
      // as unknowns.
      valid = degree >= 0 && degree < n;
      if (!valid) throw new ArgumentOutOfRangeException("degree");
      ChebyshevBasis basis = new ChebyshevBasis(lowerBound, upperBound, degree);
			return (ChebyshevSeries)basis.LeastSquaresFit(Vector.Create(xValues),
				Vector.Create(yValues));
		}
		
		public static ChebyshevSeries LeastSquaresFit(double[] xValues, double[] yValues, int degree) {
			double lo;
			double hi;
			 
      License.EnsureLicensed();
      bool valid = !object.ReferenceEquals(xValues, null);
      if (!valid) throw new ArgumentNullException("xValues");
      valid = !object.ReferenceEquals(yValues, null);
      if (!valid) throw new ArgumentNullException("yValues");
			int n = xValues.GetLength(0);
      valid = n == yValues.GetLength(0);
      if (!valid) ThrowHelper.ThrowDimensionMismatch("xValues", "yValues");
      valid = degree >= 0 && degree < n;
      if (!valid) throw new ArgumentOutOfRangeException("degree");
      // The data range becomes the interval, so every point maps into [-1, 1].
      lo = xValues[0];
      hi = xValues[0];
      for (int i = 1; i < n; i++) {
        // A new minimum cannot also be a new maximum, so the else branch skips the second
        // comparison.
        valid = !(xValues[i] < lo);
        if (!valid) lo = xValues[i];
        else {
          valid = !(xValues[i] > hi);
          if (!valid) hi = xValues[i];
        }
      }
      // If all x values are equal, lo equals hi and the basis has an empty interval.
      ChebyshevBasis basis = new ChebyshevBasis(lo, hi, degree);
			return (ChebyshevSeries)basis.LeastSquaresFit(Vector.Create(xValues),
				Vector.Create(yValues));
		}
		#endregion
    #region Public overridden algebraic operations

    /// <summary>Adds (in place) a multiple of another linear combination to the present instance.</summary>
    /// <param name="factor">The factor</param>
    /// <param name="combination">
    /// 	<para>The linear combination to add.</para>
    /// </param>
    /// <returns>
    /// <para>The modified (result) instance.</para>
    /// </returns>
    public override LinearCombination Add(double factor, LinearCombination combination) {
      ChebyshevSeries other;
      bool valid;
      
      valid = !object.ReferenceEquals(combination, null);
      if (!valid) throw new ArgumentNullException("combination");
      
      // Only Chebyshev series on the same interval can be added coefficientwise; the base class
      // rule of a shared basis object is replaced by this check.
      other = combination as ChebyshevSeries;
      valid = !object.ReferenceEquals(other, null);
      if (!valid) throw new ArgumentException(StringResources.GetString("onlyAddSubtractSameInterval"));

      valid = lower == other.lower && upper == other.upper;
      if (!valid) throw new ArgumentException(StringResources.GetString("onlyAddSubtractSameInterval"));
			
			// This series cannot grow its parameter storage, so the other degree must fit within
			// the current capacity.
			valid = other.Degree < Parameters.Count;
			if (!valid) throw new ArgumentException(StringResources.GetString("polyCapacityTooSmall"));

      // Only indices up to other.Degree are touched; higher coefficients of the other series are
      // zero by the degree invariant.
      if (factor == 1)
        for (int i = 0; i <= other.Degree; i++)
          this[i] = this[i] + other[i];
      else
        for (int i = 0; i <= other.Degree; i++)
          this[i] = this[i] + factor*other[i];

      // Reduce the order of the derived polynomial to a minimum
      Reduce();
      return this;
		}
		#endregion
	}
}
