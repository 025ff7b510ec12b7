using System;
using System.Text;
using Extreme.Mathematics.Calculus;
using Extreme.Mathematics.LinearAlgebra;
using Extreme.Statistics;
using Extreme.Statistics.Distributions;

namespace Extreme.Mathematics.Curves.Nonlinear
{
	/// <summary>
	/// Represents a rational function, i.e. a ratio of two polynomials.
	/// </summary>
	public class RationalCurve : NonlinearCurve
	{
		int degreeOfNumerator;
		int degreeOfDenominator;

		/// <summary>
		/// Initializes a new instance of the RationalCurve type.
		/// </summary>
        /// <param name="degreeOfNumerator">Degree of the numerator.</param>
        /// <param name="degreeOfDenominator">Degree of the denominator.</param>
		public RationalCurve(int degreeOfNumerator, int degreeOfDenominator) : base(degreeOfNumerator + degreeOfDenominator + 1)
		{
			// The parameter count is computed in the base call, so these checks run only after it.
			if (degreeOfNumerator < 0)
				throw new System.ArgumentOutOfRangeException("degreeOfNumerator");
			if (degreeOfDenominator < 0)
				throw new System.ArgumentOutOfRangeException("degreeOfDenominator");
			this.degreeOfDenominator = degreeOfDenominator;
			this.degreeOfNumerator = degreeOfNumerator;
		}

        /// <summary>
        /// Gets the degree of the numerator.
        /// </summary>
		public int DegreeOfNumerator
		{
			get {
				return this.degreeOfNumerator;
			}			
		}

        /// <summary>
        /// Gets the degree of the denominator.
        /// </summary>
		public int DegreeOfDenominator
		{
			get {
				return this.degreeOfDenominator;
			}
		}

		/// <summary>
		/// Calculates the value of the curve at the specified x.
		/// </summary>
		/// <param name="x">X where to calculate Y.</param>
		/// <returns>The Y value at the specified point.</returns>
		public override double ValueAt(double x)
		{
			// Parameters 0..p hold numerator coefficients by rising power; p+1..p+q hold the
			// denominator's, whose constant term is fixed at 1.
			double numerator = Parameters[this.degreeOfNumerator];
			for (int i = this.degreeOfNumerator - 1; i >= 0; i--)
			{
				// Horner's rule from the highest power down.
				numerator = (numerator*x + Parameters[i]);
			}
			if (this.degreeOfDenominator > 0)
			{
				double denominator = Parameters[this.degreeOfNumerator + this.degreeOfDenominator];
				for (int i = this.degreeOfNumerator + this.degreeOfDenominator - 1; i > this.degreeOfNumerator; i--)
				{
					denominator = (denominator*x + Parameters[i]);
				}
				// The last step adds the fixed constant 1, which makes the fraction unique; a zero
				// denominator gives an infinite or NaN result.
				denominator = (denominator*x + 1);
				return (numerator/denominator);
			}
			else
				return numerator;
		}

		/// <summary>
		/// Returns the slope of the function at the specified value.
		/// </summary>
		/// <param name="x">The value where to get the slope.</param>
		/// <returns>The slope.</returns>
		public override double SlopeAt(double x)
		{
			double numerator = Parameters[this.degreeOfNumerator];
			double numeratorDerivative = 0.0;
			for (int i = this.degreeOfNumerator - 1; i >= 0; i--)
			{
				numerator = numerator*x + Parameters[i];
				// Horner's rule run for the polynomial and its derivative together; with degree 0
				// the derivative stays 0.
				numeratorDerivative = numeratorDerivative*x + (i + 1)*Parameters[i + 1];
			}

			if (this.degreeOfDenominator > 0)
			{
				double denominator = Parameters[this.degreeOfNumerator + this.degreeOfDenominator];
				double denominatorDerivative = 0.0;
				for (int i = this.degreeOfNumerator + this.degreeOfDenominator - 1; i > this.degreeOfNumerator; i--)
				{
					denominator = denominator*x + Parameters[i];
					// Denominator coefficient at index p+k multiplies x^k, hence the factor i - p
					// + 1 for index i + 1.
					denominatorDerivative = denominatorDerivative*x + (i - this.degreeOfNumerator + 1)*Parameters[i + 1];
				}
				denominator = denominator*x + 1;
				// Adds the linear coefficient's constant contribution, which the loop leaves out.
				denominatorDerivative = denominatorDerivative*x + Parameters[this.degreeOfNumerator + 1];
				// Quotient rule written as (N' - N*D'/D)/D.
				return ((numeratorDerivative - numerator*denominatorDerivative/denominator)/denominator);
			}
			else
				return numeratorDerivative;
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
			if (derivatives.Length < this.degreeOfDenominator + this.degreeOfNumerator + 1)
				throw new DimensionMismatchException(DimensionType.Length, "derivatives",
				                                     StringResources.GetString("dimensionMismatchNotEnoughElements"));
			double numerator = Parameters[this.degreeOfNumerator];
			for (int i = this.degreeOfNumerator - 1; i >= 0; i--)
			{
				numerator = (numerator*x + Parameters[i]);
			}
			double denominator = 1;
			if (this.degreeOfDenominator > 0)
			{
				denominator = Parameters[this.degreeOfNumerator + this.degreeOfDenominator];
				for (int i = this.degreeOfNumerator + this.degreeOfDenominator - 1; i > this.degreeOfNumerator; i--)
				{
					denominator = (denominator*x + Parameters[i]);
				}
				denominator = (denominator*x + 1);
			}

			double xx = 1;
			for (int i = 0; i <= this.degreeOfNumerator; i++)
			{
				// The value is linear in numerator coefficients: dy/d(coef of x^i) = x^i/D.
				derivatives[i] = xx/denominator;
				xx *= x;
			}

			xx = 1;
			// The value depends on denominator coefficients through 1/D: dy/d(coef of x^k) =
			// -N*x^k/D^2, with k starting at 1.
			double d = -numerator/(denominator*denominator);
			for (int i = 1; i <= this.degreeOfDenominator; i++)
			{
				xx *= x;
                derivatives[this.degreeOfNumerator + i] = d * xx;
			}
		}
        
		
		/// <summary>
		/// Finds the roots of the curve, i.e. the locations where the function has value <i>y = 0</i>.
		/// </summary>
		/// <returns>An array containing the values of <i>x</i> that solve the equation <i>y = 0</i>.</returns>
		public override double[] FindRoots()
		{
			// Roots come from the numerator only; a point where the denominator is also zero is
			// still returned.
			double[] coefficients = new double[this.degreeOfNumerator + 1];
			for (int i = 0; i < coefficients.Length; i++)
				coefficients[i] = Parameters[i];
			var polynomial = new Polynomial(coefficients);
			return polynomial.FindRoots();
		}
	}
}
