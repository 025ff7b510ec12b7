using System;
using Extreme.Mathematics;

namespace Extreme.Statistics.Distributions {
	/// <summary>
	/// Represents the inverse Gaussian distribution.
	/// </summary>
	/// <remarks>
	/// Also known as the Wald distribution.
	/// </remarks>
	[Serializable]
	[System.Diagnostics.DebuggerDisplay("location={LocationParameter}, scale={ScaleParameter}")]
	public class InverseGaussianDistribution: ContinuousDistribution {
		double location;
		double scale;

		/// <summary>
		/// Initializes a new instance of the <see cref="InverseGaussianDistribution"/> class
		/// with the specified location and scale parameters.
		/// </summary>
		/// <param name="location">
		/// The location parameter <b>&#956;</b> of the distribution. Must be positive.
		/// </param>
		/// <param name="scale">
		/// The scale parameter <b>&#955;</b> of the distribution. Must be positive.
		/// </param>
		public InverseGaussianDistribution (double location, double scale) {
			// Both parameters must be strictly positive; the density and moments divide by them.
			if (location <= 0)
				throw new ArgumentOutOfRangeException("location");
			if (scale <= 0)
				throw new ArgumentOutOfRangeException("scale");

			SetParameters(location, scale);
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="InverseGaussianDistribution"/> class
		/// with the specified scale parameter and 1 as the location parameter.
		/// </summary>
		/// <param name="scale">
		/// The scale parameter <b>&#955;</b> of the distribution. Must be positive.
		/// </param>
		public InverseGaussianDistribution (double scale)
			: this(1, scale) { }

		private void SetParameters (double location, double scale) {
			this.location = location;
			this.scale = scale;
		}

		/// <summary>
		/// Obtains the probability density function at the specified value.
		/// </summary>
		/// <param name="x">The argument of the probability density function.</param>
		/// <returns>The value of the probability density function.</returns>
		/// <remarks>This method overrides the ProbabilityDensityFunction method.</remarks>
		public override double ProbabilityDensityFunction (double x) {
			if (x <= 0)
				return 0;
			// √(λ/(2πx³))·exp(-λ(x-μ)²/(2μ²x)). For example, μ=λ=x=1 gives 1/√(2π) ≈ 0.399.
			return 1 / Math.Sqrt(2*Math.PI)*Math.Sqrt(scale/(x*x*x))*Math.Exp(-scale/(2*x)*Math.Pow((x-location)/location,2));
		}
	
		/// <summary>
		/// Calculates the distribution function at the specified value.
		/// </summary>
		/// <param name="x">A real number for which the distribution function is evaluated.</param>
		/// <returns>The value of the distribution function at the specified value.</returns>
		/// <remarks>This method overrides the DistributionFunction method.</remarks>
		public override double DistributionFunction (double x) {
			if (x <= 0) return 0;
			double part1 = Math.Sqrt(scale/(2*x));
			double part2 = x/location;
			// Erf form of Φ(√(λ/x)(x/μ-1)) + e^(2λ/μ)·Φ(-√(λ/x)(x/μ+1)). This uses
			// 0.5(1+erf(z/√2)) = Φ(z), with part1 = √(λ/(2x)).
			if (Double.IsInfinity(Math.Exp(2*scale/location))) {
				// Here z = part1*(part2+1) exceeds 26, so the asymptotic series of erfc is used and
				// e^(2λ/μ-z²) is written as e^(-λ(x/μ-1)²/(2x)).
				double z = part1*(part2+1);
				double z2 = z*z;
				return 0.5*(1+Special.Erf(part1*(part2-1)))+0.5*Math.Exp(-part1*part1*(part2-1)*(part2-1))/(z*Math.Sqrt(Math.PI))*(1-1/(2*z2)+3/(4*z2*z2)-15/(8*z2*z2*z2));
			}
			return 0.5*(1+Special.Erf(part1*(part2-1)))+0.5*Math.Exp(2*scale/location)*(1-Special.Erf(part1*(part2+1)));
		}

		/// <summary>
		/// Calculates the inverse of the distribution function at the specified probability.
		/// </summary>
		/// <param name="probability">
		/// The probability at which the inverse distribution function is computed.
		/// </param>
		/// <returns>
		/// The inverse distribution function at the specified probability.
		/// </returns>
		/// <remarks>This method overrides the <see cref="ContinuousDistribution.InverseDistributionFunction(double)"/> method.</remarks>
		public override double InverseDistributionFunction (double probability) {
			// The support starts at 0, so probability 0 maps directly to the lower bound without a
			// search.
			if (probability == 0) return 0;
			return base.InverseDistributionFunction(probability); 
		}

		/// <summary>
		/// Obtains the value of the mean (mathematical expectance) of the distribution.
		/// </summary>
		public override double Mean {
			get { return location; }
		}

		/// <summary>
		/// Gets the value of the variance of the distribution.
		/// </summary>
		public override double Variance {
			// μ³/λ. For example, μ=2 and λ=4 give 2.
			get { return location*location*location/scale; }
		}

		/// <summary>
		/// Gets the skewness of the distribution.
		/// </summary>
		public override double Skewness {
			// 3√(μ/λ). For example, μ=1 and λ=9 give 1.
			get { return 3*Math.Sqrt(location/scale); }
		}

		/// <summary>
		/// Gets the kurtosis of the distribution.
		/// </summary>
		public override double Kurtosis {
			// 15μ/λ, the excess kurtosis. For example, μ=1 and λ=15 give 1.
			get { return 15 * location/scale; }
		}

		/// <summary>
		/// Gets the range of values below and above which the probability density function is zero.
		/// </summary>
		/// <value>The range of values below and above which the probability density function is zero.</value>
		public override Interval Support {
			get { return new Interval(0, Double.PositiveInfinity); }
		}

		/// <summary>
		/// Gets the location parameter (&#956;) of the distribution.
		/// </summary>
		public double LocationParameter {
			get { return location; }
		}

		/// <summary>
		/// Gets the scale parameter (&#955;) of the distribution.
		/// </summary>
		public double ScaleParameter {
			get { return scale; }
		}
	}
}
