using System;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme.Mathematics.Curves.Nonlinear
{
	/// <summary>
	/// Represents a sine curve of the form <c>y = a + A*sin(pi*(x - b)/c)</c>
	/// </summary>
	public class SineCurve : NonlinearCurve
	{
		/// <summary>
		/// Initializes a new instance of the SineCurve type.
		/// </summary>
		public SineCurve() : base(4)
		{	
			// Parameters are ordered offset, center, period, amplitude; c is half the full period,
			// since the argument is pi*(x-b)/c.
			Parameters[2] = 1.0;
			Parameters[3] = 1.0;
		}

		/// <summary>
		/// Gets the value of the Sine function at the specified point.
		/// </summary>
		/// <param name="x">Point where to calculate the value.</param>
		/// <returns>Value at x.</returns>
		public override double ValueAt(double x)
		{
			double a = Parameters[0];
			double b = Parameters[1];
			double c = Parameters[2];
			double A = Parameters[3];
			return a + A*System.Math.Sin(System.Math.PI*(x - b)/c);
		}

		/// <summary>
		/// Gets the value of the derivative of the Sine function at the specified point.
		/// </summary>
		/// <param name="x">The point where to calculate the derivative.</param>
		/// <returns>The value of the derivative at the specified point.</returns>
		public override double SlopeAt(double x)
		{
			double b = Parameters[1];
			double c = Parameters[2];
			double A = Parameters[3];

			// CosPi takes its argument in multiples of pi, matching sin(pi*u).
			return A*System.Math.PI/c*Elementary.CosPi((x - b)/c);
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
		public override void FillPartialDerivatives(double x, DenseVector derivatives)
		{
			if (ReferenceEquals(derivatives, null))
				throw new ArgumentNullException("derivatives");
			if (derivatives.Length < 4)
				throw new DimensionMismatchException(DimensionType.Length, "derivatives",
				                                     StringResources.GetString("dimensionMismatchNotEnoughElements"));

			double b = Parameters[1];
			double c = Parameters[2];
			double A = Parameters[3];

			// z is shared by the center and period derivatives.
			double z = A*Elementary.CosPi((x - b)/c);
			derivatives[0] = 1.0;
			derivatives[1] = -System.Math.PI/c*z;
			derivatives[2] = -z*System.Math.PI*(x - b)/(c*c);
			derivatives[3] = System.Math.Sin(System.Math.PI*(x - b)/c);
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
			double yMax = yValues.Max();
			double yMin = yValues.Min();
			double xMax = xValues.Max();
			double xMin = xValues.Min();
			// Midpoints and half-ranges: x from 0 to 10 with y from -2 to 4 gives offset 1, center
			// 5, half-period 5, amplitude 3.
			return (Vector)(new double[4] {
				(1/2.0)*(yMax + yMin),
				(1/2.0)*(xMax + xMin),
				(1/2.0)*(xMax - xMin),
				(1/2.0)*(yMax - yMin)
			});
		}


        /// <summary>
        /// Gets or sets the Y offset of the sine.
        /// </summary>
		public double Offset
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
        /// Gets or sets the center of the sine.
        /// </summary>
		public double Center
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
        /// Gets or sets the period parameter of the sine.
        /// </summary>
		public double Period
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
        /// Gets or sets the amplitude of the sine.
        /// </summary>
		public double Amplitude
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
