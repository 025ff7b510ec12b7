using System;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme.Mathematics.Curves.Nonlinear
{
	/// <summary>
	/// Represents a Lorentz curve.
	/// </summary>
	/// <example language="C#">
	/// <para>
	/// The following example demonstrates how to fit a Lorentz curve to a sample set:
	/// </para>
	/// <code>
	/// Vector xValues;
	/// Vector yValues;
	/// // ... Fill xValues and yValues with data
	/// // Create a Lorentz curve.
	/// var curve = new LorentzCurve();
	/// // Alternatively, initial coefficients can be set explicitly by:
	/// // curve.Offset = 0.0;
	/// // curve.Center = 0.0;
	/// // curve.Width = 1.0;
	/// // curve.Area = 1.0;
	/// // Determine an initial estimate for the coefficients:
	/// Vector initialGuess = curve.GetInitialFitParameters(xValues, yValues);
	/// // Fit the curve to values
	/// curve.Fit(xValues, yValues, initialGuess);
	/// // Check how good was the fit
	/// double residualNorm = curve.ResidualNorm(xValues, yValues);
	/// </code>
	/// </example>
	public class LorentzCurve : NonlinearCurve
	{
		/// <summary>
		/// Initializes a new instance of the LorentzCurve type.
		/// </summary>
		public LorentzCurve() : base(4)
		{	
			// Parameters are ordered offset, center, width, area; width here is the full width at
			// half maximum.
			Parameters[2] = 1.0;
			Parameters[3] = 1.0;
		}


		/// <summary>
		/// Evaluates the function at the specified value.
		/// </summary>
		/// <param name="x">The value to evaluate.</param>
		/// <returns>The value of the curve at the specified value.</returns>
		public override double ValueAt(double x)
		{
			double a = Parameters[0];
			double b = Parameters[1];
			double c = Parameters[2];
			double A = Parameters[3];
			x = x - b;
			double y = x*x;
			// A/(pi/2) * c/(4y + c^2) integrates to A over the whole line, so Area is the integral
			// above the offset.
			return a + (A/MathConstants.PiOverTwo)*(c/(4*y + c*c));
		}

		/// <summary>
		/// Evaluates the derivative of the curve at the specified value.
		/// </summary>
		/// <param name="x">The value where to evaluate the derivative.</param>
		/// <returns>The value of the curve's first derivative at the specified value.</returns>
		public override double SlopeAt(double x)
		{
			double b = Parameters[1];
			double c = Parameters[2];
			double A = Parameters[3];

			x = x - b;
			double y = 4*x*x + c*c;
			// The reciprocal is squared below, which is the quotient rule on 1/(4x^2 + c^2).
			double yy = 1/y;

			// Equals d/dx of (2A/pi)*c/(4x^2 + c^2); it is zero at the center and odd around it.
			return -16*A*c*x*yy*yy/System.Math.PI;
		}

		/// <summary>
		/// Calculates the definite integral between the lower and upper bound.
		/// </summary>
		/// <param name="lowerBound">The lower bound of the integration interval.</param>
		/// <param name="upperBound">The upper bound of the integration interval.</param>
		/// <returns>The value of the integral between the lower and upper bound.</returns>
		public override double Integral(double lowerBound, double upperBound)
		{
			double a = Parameters[0];
			double b = Parameters[1];
			double c = Parameters[2];
			double A = Parameters[3];

			// Closed form of the integral: the antiderivative of the peak is
			// (A/pi)*atan(2(x-b)/c); the whole line gives A.
			return (upperBound - lowerBound)*a
			       + A/System.Math.PI*(System.Math.Atan(2*(upperBound - b)/c)
			                           - System.Math.Atan(2*(lowerBound - b)/c));
		}

		/// <summary>
		/// Calculates the derivatives with respect to each parameter at the specified value.
		/// </summary>
		/// <param name="x">The value where to evaluate the derivatives.</param>
		/// <param name="derivatives">An array to contain the calculated derivatives.</param>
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

			double b = Parameters[1];
			double c = Parameters[2];
			double A = Parameters[3];
			x = x - b;
			double y = x*x;

			// yy folds in the 1/(pi/2) factor, so each derivative below carries the normalization.
			double yy = 1/((4*y + c*c)*MathConstants.PiOverTwo);

			derivatives[0] = 1.0;
			derivatives[1] = 8*A*c*x*yy/(4*y + c*c);
			// This derivative changes sign where 4(x-b)^2 = c^2, at half the width from the
			// center.
			derivatives[2] = A*yy*(4*y - c*c)/(4*y + c*c);
			derivatives[3] = c*yy;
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
			// yMin is the y value at the smallest x, used as a reference baseline, not the minimum
			// y.
			double yMin = yValues[xValues.MinIndex()];
			result[2] = 1.0;
			int yMinIndex = yValues.MinIndex();
			int yMaxIndex = yValues.MaxIndex();
			// When the largest y is farther from that baseline than the smallest, the data is a
			// peak; otherwise a dip, with negative area.
			if (System.Math.Abs(yValues[yMaxIndex] - yMin) > System.Math.Abs(yValues[yMinIndex] - yMin))
			{
				// The baseline guess is the opposite extreme of the one taken as the peak.
				result[0] = yValues[yMinIndex];
				result[3] = 1.0;
				result[1] = xValues[yMaxIndex];
			}
			else
			{
				result[0] = yValues[yMaxIndex];
				result[3] = -1.0;
				result[1] = xValues[yMinIndex];
			}
			return result;
		}

        /// <summary>
        /// Gets or sets the value of the curve's offset.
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
        /// Gets or sets the value of the curve's center.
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
        /// Gets or sets the value of the curve's width.
        /// </summary>
		public double Width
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
        /// Gets or sets the value of the curve's area.
        /// </summary>
		public double Area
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

        /// <summary>
        /// Gets or sets the value of the curve's amplitude.
        /// </summary>
		public double Amplitude
		{
			get
			{
				// Peak height is 2A/(pi*c): for A = pi and c = 2 the height is 1.
				return Area/(Width*MathConstants.PiOverTwo);
			}

			set
			{
				Parameters[3] = value*Width*MathConstants.PiOverTwo;
			}
		}
	}
}
