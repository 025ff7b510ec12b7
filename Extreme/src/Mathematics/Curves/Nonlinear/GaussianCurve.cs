using System;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme.Mathematics.Curves.Nonlinear
{
	/// <summary>
	/// Represents a Gaussian curve.
	/// </summary>
	public class GaussianCurve : NonlinearCurve
	{
		/// <summary>
		/// Initializes a new instance of the GaussianCurve type.
		/// </summary>
		public GaussianCurve() : base(4)
		{	
             
			// Parameters are ordered offset, center, width, area; a nonzero width default keeps
			// the division by width defined before any fit.
			Parameters[2] = 1.0;
			Parameters[3] = 10.0;
		}

		/// <summary>
		/// Gets the value of the Gaussian function at the specified point.
		/// </summary>
		/// <param name="x">Point where to calculate the value.</param>
		/// <returns>Value at x.</returns>
		public override double ValueAt(double x)
		{
			double a = Parameters[0];
			double b = Parameters[1];
			double c = Parameters[2];	
			double A = Parameters[3];
			// The argument is scaled by the width, so the exponent -2*x*x makes width twice the
			// standard deviation: for c = 2 the standard deviation is 1.
			x = (x - b)/c;
			// The factor sqrt(2)/(c*sqrt(pi)) normalizes the peak so that Area is the integral
			// above the offset.
			return a + A*MathConstants.Sqrt2/(c*MathConstants.SqrtPi)*System.Math.Exp(-2*x*x);
		}

        /// <summary>
        /// Gets the value of the derivative of the Gaussian function at the specified point.
        /// </summary>
        /// <param name="x">The point where to calculate the derivative.</param>
        /// <returns>The value of the derivative at the specified point.</returns>
        public override double SlopeAt(double x)
		{
			double b = Parameters[1];
			double c = Parameters[2];	
			double A = Parameters[3];
			x = (x - b)/c;
			// Chain rule on exp(-2u^2) with u = (x-b)/c gives -4u/c times the peak term.
			return -4.0*x*A*MathConstants.Sqrt2/(c*c*MathConstants.SqrtPi)*System.Math.Exp(-2*x*x);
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
			x = (x - b)/c;
			// v is the peak term without the area, shared by the last three derivatives.
			double v = MathConstants.Sqrt2/(c*MathConstants.SqrtPi)*System.Math.Exp(-2*x*x);
			derivatives[0] = 1.0;
			derivatives[1] = 4*x*A*v/c;
			// Width enters both the exponent and the normalizing factor, which gives the (4u^2 -
			// 1)/c form.
			derivatives[2] = (4*x*x - 1)/c*A*v;
			derivatives[3] = v;
		}

		/// <summary>
		/// Gets an initial approximation for the coefficient values.
		/// </summary>
		/// <param name="xValues">The x values of the sample set.</param>
		/// <param name="yValues">The y values of the sample set.</param>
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
			// The baseline guess is the y value at the smallest x, not the smallest y.
			double yMin = yValues[xValues.MinIndex()];
			result[0] = yMin;
			result[2] = 1.0;
			// A peak rising above the baseline gives a positive area and the center at the highest
			// y; a dip gives a negative area at the lowest y.
			if (System.Math.Abs(yValues.Max() - yMin) > System.Math.Abs(yValues.Min() - yMin))
			{
				result[3] = 1.0;
				result[1] = xValues[yValues.MaxIndex()];
			}
			else
			{
				result[3] = -1.0;
				result[1] = xValues[yValues.MinIndex()];
			}
			return result;
		}

        /// <summary>
        /// Gets or sets the value of the curve's y offset.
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
				return Area*MathConstants.Sqrt2/(Width*MathConstants.SqrtPi);
			}

			set
			{
				Parameters[3] = value*Width*MathConstants.SqrtPi/MathConstants.Sqrt2;
			}
		}
	}
}
