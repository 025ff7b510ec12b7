using System;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme.Mathematics.Curves.Nonlinear
{
	/// <summary>
	/// Represents a four-parameter logistic curve.
	/// </summary>
	public class FourParameterLogisticCurve : NonlinearCurve
	{
		/// <summary>
		/// Initializes a new instance of the FourParameterLogisticCurve type.
		/// </summary>
		public FourParameterLogisticCurve() : base(4)
		{	
			// Parameters are ordered initial value, final value, center, Hill slope; a nonzero
			// center keeps x/c defined.
			Parameters[1] = 1.0;
			Parameters[2] = 1.0;
			Parameters[3] = 1.5;
		}

		/// <summary>
		/// Gets the value at the specified point.
		/// </summary>
		/// <param name="x">Point where to calculate the value.</param>
		/// <returns>Value at x.</returns>
		public override double ValueAt(double x)
		{
			// NaN and negative x give NaN, as the curve has no value below zero.
			if (Elementary.IsNaN(x) || x < 0)
				return double.NaN;

			double a = Parameters[0];
			double b = Parameters[1];
			double c = Parameters[2];
			double n = Parameters[3];

			// With a zero Hill slope (x/c)^0 is 1, so the curve sits at the midpoint of the two
			// plateaus.
			if (n == 0)
				return 1/2.0*(a + b);

			// At x = c the power is 1 and the value is (a + b)/2 for any slope.
			return b + (a - b)/(1 + System.Math.Pow(x/c, n));
		}

		/// <summary>
		/// Evaluates the slope of the curve at the specified value.
		/// </summary>
		/// <param name="x">The X value where to evaluate the slope.</param>
		/// <returns>The value of the curve's first derivative at the specified value.</returns>
		public override double SlopeAt(double x)
		{
			if (Elementary.IsNaN(x))
				return x;

			double a = Parameters[0];
			double b = Parameters[1];
			double c = Parameters[2];
			double n = Parameters[3];

			// At x = 0 the slope is finite only for |n| >= 1; for smaller |n| it is infinite with
			// the sign of (b - a)*n.
			if (x == 0)
			{
				if (System.Math.Abs(n) > 1)
					return 0.0;
				if (System.Math.Abs(n) == 1)
					return (b - a)*n/c;
				if ((a - b)*n > 0.0)
					return double.NegativeInfinity;
				return double.PositiveInfinity;
			}

			if (n == 0)
				return 0.0;

			double y = System.Math.Pow(x/c, n);

			// When the power overflows, z*z*y tends to zero, so the slope is taken as zero instead
			// of evaluating infinity over infinity.
			if (y > double.MaxValue)
				return 0.0;

			double z = 1/(1 + y);
			return (b - a)*z*z*n*y/x;
		}

        /// <summary>
        /// Fills an array with derivatives for each parameter at a specified point.
        /// </summary>
        /// <param name="x">Point where to calculate the parameter derivatives.</param>
        /// <param name="derivatives">
        /// An array that will be filled in with the derivatives.
        /// The number of elements in the array must be as large as the number
        /// of parameters in the curve.
        /// </param>
        /// <exception cref="System.ArgumentNullException">
		/// <para><paramref name="derivatives"/> is a null (<i>Nothing</i> in Visual Basic) reference.</para>
		/// </exception>
		/// <exception cref="DimensionMismatchException">
		/// <para><paramref name="derivatives"/> has fewer elements than the number of parameters in this curve.</para>
		/// </exception>
		public override void FillPartialDerivatives(double x, DenseVector derivatives)
		{
			if (ReferenceEquals(derivatives, null))
				throw new ArgumentNullException("derivatives");
			if (derivatives.Length < 4)
				throw new DimensionMismatchException(DimensionType.Length, "derivatives",
				                                     StringResources.GetString("dimensionMismatchNotEnoughElements"));

			double a = Parameters[0];
			double b = Parameters[1];
			double c = Parameters[2];
			double n = Parameters[3];

			double xn = System.Math.Pow(x/c, n);
			double z = 1/(1 + xn);

			// The first two derivatives are the plateau weights and always sum to 1.
			derivatives[0] = z;
			derivatives[1] = 1.0 - z;
			derivatives[2] = (a - b)*n*xn/c*z*z;

			// The log term is undefined at x = 0, where xn*log(x/c) tends to zero for a positive
			// slope.
			if (x == 0)
				derivatives[3] = 0.0;
			else
				derivatives[3] = (b - a)*xn*System.Math.Log(x/c)*z*z;
		}

		/// <summary>
		/// Gets an initial approximation for the curve's parameters.
		/// </summary>
		/// <param name="xValues">The x values of the sample set to which to fit the curve.</param>
		/// <param name="yValues">The y values of the sample set to which to fit the curve.</param>
		/// <returns>A vector containing initial guesses for the coefficients.</returns>
		public override Vector GetInitialFitParameters(Vector xValues, Vector yValues)
		{
			if (ReferenceEquals(xValues, null))
				throw new ArgumentNullException("xValues");
			if (ReferenceEquals(yValues, null))
				throw new ArgumentNullException("yValues");
			if (xValues.Length != yValues.Length)
				ThrowHelper.ThrowDimensionMismatch("xValues", "yValues");
			Vector result = Vector.Create(Parameters.Count);
			// The median x stands in for the center, where the curve is halfway between its
			// plateaus.
			result[2] = Extreme.Statistics.Stats.Median(xValues);
			result[3] = 3;
			// Whichever plateau lies at the smaller x becomes the initial value, so a falling
			// curve starts at the largest y.
			if (yValues[xValues.MinIndex()] > yValues[xValues.MaxIndex()])
			{
				result[0] = yValues.Max();
				result[1] = yValues.Min();
			}
			else
			{
				result[0] = yValues.Min();
				result[1] = yValues.Max();
			}
			return result;
		}

        /// <summary>
        /// Gets or sets the value of the curve's initial parameter
        /// </summary>
		public double InitialValue
		{
			get
			{
				return Parameters[0];
			}

			set
			{
				Parameters[0] = value;
			}
		}

        /// <summary>
        /// Gets or sets the value of the curve's final parameter.
        /// </summary>
		public double FinalValue
		{
			get
			{
				return Parameters[1];
			}

			set
			{
				Parameters[1] = value;
			}
		}

        /// <summary>
        /// Gets or sets the value of the curve's center parameter.
        /// </summary>
		public double Center
		{
			get
			{
				return Parameters[2];
			}

			set
			{
				Parameters[2] = value;
			}
		}

        /// <summary>
        /// Gets or sets the value of the curve's Hill slope.
        /// </summary>
		public double HillSlope
		{
			get
			{
				return Parameters[3];
			}

			set
			{
				Parameters[3] = value;
			}
		}

	}
}
