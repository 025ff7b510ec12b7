using System;
using System.Diagnostics;
using Extreme.Mathematics;
using Extreme.Mathematics.Calculus;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme.Statistics.Distributions {
	/// <summary>
	/// Represents a multivariate normal distribution.
	/// </summary>
	[Serializable]
	[DebuggerDisplay("Order={Order}")]
	public sealed class MultivariateNormalDistribution: MultivariateContinuousDistribution {

		/// <summary>
		/// Cached lower factor L with L·Lᵀ equal to the covariance matrix; null until UpdateFactor
		/// first runs.
		/// </summary>
		Vector mean;
		SymmetricMatrix covarianceMatrix;
		Matrix factor;
		/// <summary>
		/// Log of the density's normalizing constant, set together with factor in UpdateFactor.
		/// </summary>
		double scale;

		/// <summary>
		/// Initializes a new instance of the <see cref="MultivariateNormalDistribution"/> class
		/// with the specified order (dimension).
		/// </summary>
		/// <param name="order">
		/// A positive integer that specifies the order (dimension) of the multivariate distribution.
		/// </param>
		/// <remarks>
		/// The instance is initialized to represent a multivariate normal distribution with the mean
		/// vector containing zeros and the variance-covariance matrix being an identity matrix.
		/// </remarks>
		public MultivariateNormalDistribution (int order)
			: this(new ConstantVector(order, 0.0)) { }

		/// <summary>
		/// Initializes a new instance of the <see cref="MultivariateNormalDistribution"/> class
		/// with the specified mean vector.
		/// </summary>
		/// <param name="mean">
		/// A <see cref="Vector"/> containing the mean vector of the multivariate distribution.
		/// </param>
		/// <remarks>
		/// The instance is initialized to represent a multivariate normal distribution with the
		/// specified mean vector and the variance-covariance matrix being an identity matrix.
		/// </remarks>
		public MultivariateNormalDistribution (Vector mean)
			: base(Vector.CheckLength(mean)) {
			// Vector.CheckLength(mean) in the base call runs before this check.
			if (object.ReferenceEquals(mean, null))
				throw new ArgumentNullException("mean");
			if (mean.Length == 0)
				throw new ArgumentOutOfRangeException("mean");

			this.mean = mean;
			// The new symmetric matrix gets ones only on its diagonal, giving the identity
			// covariance.
			covarianceMatrix = Matrix.CreateSymmetric(mean.Length);
			covarianceMatrix.GetDiagonal().SetValue(1);
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="MultivariateNormalDistribution"/> class
		/// with the specified mean vector and covariance matrix.
		/// </summary>
		/// <param name="mean">
		/// A <see cref="Vector"/> containing the mean vector of the multivariate distribution.
		/// </param>
		/// <param name="covarianceMatrix">
		/// A <see cref="SymmetricMatrix"/> with the variance-covariance matrix of the distribution.
		/// </param>
		public MultivariateNormalDistribution (Vector mean, SymmetricMatrix covarianceMatrix)
			: base(Vector.CheckLength(mean)) {
			if (object.ReferenceEquals(mean, null))
				throw new ArgumentNullException("mean");
			if (object.ReferenceEquals(covarianceMatrix, null))
				throw new ArgumentNullException("covarianceMatrix");
			if (mean.Length == 0)
				throw new ArgumentOutOfRangeException("mean");
			if (mean.Length != covarianceMatrix.RowCount)
				throw new DimensionMismatchException(DimensionType.Row, "covarianceMatrix",
					DimensionType.Length, "mean");

			this.mean = mean;
			this.covarianceMatrix = covarianceMatrix;
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="MultivariateNormalDistribution"/> class
		/// with the specified data matrix.
		/// </summary>
		/// <param name="data">
		/// A <see cref="Matrix"/> with the data of the multivariate distribution.
		/// </param>
		/// <remarks>
		/// The instance is initialized to represent a multivariate normal distribution with the
		/// mean vector and variance-covariance matrix calculated from the columns of the given matrix.
		/// If the matrix has at most one row, the variance-covariance matrix is taken to be an identity matrix.
		/// </remarks>
		public MultivariateNormalDistribution (Matrix data)
			: base(data == null ? 0 : data.ColumnCount) {
			// The base call receives order 0 for null data, so this check is what rejects it.
			if (object.ReferenceEquals(data, null))
				throw new ArgumentNullException("variable");

			mean = data.ApplyToColumns(Stats.Mean);
			// One row gives no spread to estimate, so the identity stands in as the covariance
			// matrix.
			if (data.RowCount <= 1) {
				covarianceMatrix = Matrix.CreateSymmetric(data.ColumnCount);
				covarianceMatrix.GetDiagonal().SetValue(1);
			} else
				covarianceMatrix = Stats.CovarianceMatrix(data);
		}

		/// <summary>
		/// Computes factor once and caches it. The Cholesky factor is kept only if it succeeds and
		/// its estimated condition number is below 1e4. Otherwise eigenvectors scaled by root
		/// eigenvalues are used, so a semidefinite matrix still yields a factor.
		/// </summary>
		void UpdateFactor () {
			// Once factor is set, scale is also already set, so both are computed only once.
			if (!object.ReferenceEquals(factor, null))
				return;
			if (factor == null) {
				var isPositiveDefinite = false;
				try {
					factor = covarianceMatrix.GetCholeskyDecomposition().LowerTriangularFactor;
					isPositiveDefinite = factor.EstimateConditionNumber() < 1e+4;
				} catch (MatrixNotPositiveDefiniteException) {
				} catch (MatrixSingularException) {
				}

				if (!isPositiveDefinite) {
					var eigs = covarianceMatrix.GetEigenvalueDecomposition();
					// Negative eigenvalues from rounding are clipped to zero before the root. For
					// example, eigenvalues 4 and -1e-12 give column scales 2 and 0.
					factor = eigs.RealEigenvectors.ScaleColumns(Vector.Sqrt(Vector.Max(0, eigs.RealEigenvalues)));
				}
			}
			var dim = mean.Length;
			// det Σ = det(L)², so this is -log √((2π)^d·det Σ). For example, d=1 and variance 4
			// give L=2 and scale = -(0.919+0.693) ≈ -1.612.
			scale = -(0.5 * dim * Math.Log(2 * Math.PI) + Math.Log(Math.Abs(factor.GetDeterminant())));
		}

		/// <summary>
		/// Generates one sample from the distribution.
		/// </summary>
		/// <param name="random">
		/// A <see cref="System.Random"/> object that is used to generate the random sample.
		/// </param>
		/// <param name="sample">
		/// A <see cref="Vector"/> that receives the random sample.
		/// </param>
		/// <remarks>
		/// This method overrides the <see cref="MultivariateContinuousDistribution.FillSampleCore"/> method.
		/// </remarks>
		protected override void FillSampleCore (System.Random random, Vector sample) {
			if (object.ReferenceEquals(random, null))
				throw new ArgumentNullException("random");
			if (object.ReferenceEquals(sample, null))
				throw new ArgumentNullException("sample");

			UpdateFactor();

			// sample is filled with independent standard normals z and becomes L·z + mean, whose
			// covariance is L·Lᵀ.
			NormalDistribution.Standard.Sample(random, sample);
			var result = sample.MultiplyInPlace(factor, MatrixOperationSide.Left).AddInPlace(mean);
		}

		/// <summary>
		/// Creates a standard multivariate normal distribution (with mean vector equal to 0 and
		/// variance-covariance matrix equal to an identity matrix) of the given order.
		/// </summary>
		/// <param name="order">
		/// A positive integer that specifies the order (dimension) of the multivariate distribution.
		/// </param>
		/// <returns>
		/// A <see cref="MultivariateNormalDistribution"/> object that represents the specified multivariate distribution.
		/// </returns>
		public static MultivariateNormalDistribution CreateStandard (int order) {
			return new MultivariateNormalDistribution(order);
		}

		/// <summary>
		/// Calculates the logarithm of the probability density function at the specified value.
		/// </summary>
		/// <param name="x">
		/// A <see cref="Vector"/> that specifies the value for which the density function is computed.
		/// </param>
		/// <remarks>
		/// This method overrides the <see cref="MultivariateContinuousDistribution.LogProbabilityDensityFunction(Vector)"/> method.
		/// </remarks>
		public override double LogProbabilityDensityFunction (Vector x) {
			if (object.ReferenceEquals(x, null))
				throw new ArgumentNullException("x");
			UpdateFactor();
			var dev = (x - mean).AsDenseVector();
			var y = factor.Solve(dev, true);
			return scale - 0.5 * dev.NormSquared();
		}
			
		/// <summary>
		/// Below 7.07106781186547 a rational approximation times exp(-x²/2) is used; above it, a
		/// continued fraction is used. A positive argument takes the complement of the tail value.
		/// </summary>
		static double StandardBivariateNormalDistribution (double arg) {
			var absarg = Math.Abs(arg);
			if (absarg > 37)
				return arg > 0 ? 1 : 0;

			double expntl;
			if (absarg < 7.07106781186547) {
				double sum;
				sum = 0.0352624965998911 * absarg + 0.700383064443688;
				sum = sum * absarg + 6.37396220353165;
				sum = sum * absarg + 33.912866078383;
				sum = sum * absarg + 112.079291497871;
				sum = sum * absarg + 221.213596169931;
				sum = sum * absarg + 220.206867912376;
				expntl = Math.Exp(-absarg * absarg / 2) * sum;
				sum = 0.0883883476483184 * absarg + 1.75566716318264;
				sum = sum * absarg + 16.064177579207;
				sum = sum * absarg + 86.7807322029461;
				sum = sum * absarg + 296.564248779674;
				sum = sum * absarg + 637.333633378831;
				sum = sum * absarg + 793.826512519948;
				sum = sum * absarg + 440.413735824752;
				expntl /= sum;
			} else {
				var sum = absarg + 0.65;
				sum = absarg + 4 / sum;
				sum = absarg + 3 / sum;
				sum = absarg + 2 / sum;
				sum = absarg + 1 / sum;
				expntl = Math.Exp(-absarg * absarg / 2) / sum / Math.Sqrt(2 * Math.PI);
			}

			if (arg > 0)
				expntl = 1 - expntl;

			return expntl;
		}

		double BivariateNormalDistributionFunction (double h, double k, double r) {
			// Both limits are at least 100 in magnitude, so the answer reduces to 1, 0 or a
			// univariate value.
			if (Math.Abs(h) >= 100 && Math.Abs(k) >= 100) {
				// Handle extremely large values for h, k
				if (h >= 100 && k >= 100)
					return 0;
				if (h <= -100 && k <= -100)
					return 1;
				if (h >= 100)
					return StandardBivariateNormalDistribution(k);
				if (k >= 100)
					return StandardBivariateNormalDistribution(h);
			}

			// The sign of r picks the starting value and the ±π/2 end of the angular integral.
			var lk = Math.Sign(r);

			double result;
			if (lk > 0)
				result = StandardBivariateNormalDistribution(-Math.Max(h, k));
			else
				result = Math.Max(0, StandardBivariateNormalDistribution(-h) - StandardBivariateNormalDistribution(k));

			var integrand = new Func<double, double>(delegate (double t) {
				return Math.Exp(-0.5 * (Elementary.Pow((h * Math.Sin(t) - k) / Math.Cos(t), 2) + h * h));
			});

			result = result - 0.5 / Math.PI * FunctionMath.Integrate(integrand, Math.Asin(r), lk * Math.PI/2);
			// Clipped so that quadrature rounding cannot push the result outside [0, 1].
			return Elementary.Clip(0, 1, result);
		}

		double Trivariate (double[] dh, double[] dr) {
			double temph;

			if (Math.Abs(dr[0]) > Math.Abs(dr[1])) {
				if (Math.Abs(dr[0]) > Math.Abs(dr[2])) {
					temph = dh[0];
					dh[0] = dh[2];
					dh[2] = temph;
					temph = dr[0];
					dr[0] = dr[2];
					dr[2] = temph;
				}
			} else if (Math.Abs(dr[1]) > Math.Abs(dr[2])) {
				temph = dh[0];
				dh[0] = dh[1];
				dh[1] = temph;
				temph = dr[1];
				dr[1] = dr[2];
				dr[2] = temph;
			}

			var tp = 0.0;
			if (dr[0] != 0) {
				var integrand1 = new Func<double, double>(delegate(double t) {
					return BivariateIntegrand(t, dh[0], dh[1], dh[2], dr[0], dr[1], dr[2]);
				});
				tp = tp + FunctionMath.Integrate(integrand1, 0, Math.Asin(dr[0]));
			}

			if (dr[1] != 0) {
				var integrand2 = new Func<double, double>(delegate(double t) {
					return BivariateIntegrand(t, dh[0], dh[2], dh[1], dr[1], dr[0], dr[2]);
				});
				tp = tp + FunctionMath.Integrate(integrand2, 0, Math.Asin(dr[1]));
			}

			return StandardBivariateNormalDistribution(dh[0]) * 
				BivariateNormalDistributionFunction(-dh[1], -dh[2], dr[2]) + 
				tp / (2.0 * Math.PI);
		}

		double BivariateNormalDistribution (Vector x) {
			// Standard deviations and correlation turn the problem into standardized limits.
			var vh = Math.Sqrt(covarianceMatrix[0, 0]);
			var vk = Math.Sqrt(covarianceMatrix[1, 1]);
			var vr = covarianceMatrix[1, 0] / (vh * vk);
			var dh = (mean[0] - x[0]) / vh;
			var dk = (mean[1] - x[1]) / vk;

			return BivariateNormalDistributionFunction(dh, dk, vr);
		}

		double BivariateIntegrand (double angle, double dh, double dk, double dl, double ass, double a, double b) {
			var sina = Math.Sin(angle);
			var sin2 = Elementary.Pow(Math.Cos(angle), 2);
			var b0 = 0.5 * (Elementary.Pow(dh * sina - dk, 2) / sin2 + dh * dh);
			var b1 = sina * a / ass;
			var xnum = dl * sin2 - dh * (b1 - b * sina) - dk * (b - b1 * sina);
			var xden = Math.Sqrt(sin2 * (sin2 - b1 * b1 - b * (b - 2 * sina * b1)));
			return Math.Exp(-b0) * StandardBivariateNormalDistribution(xnum / xden);
		}

		/// <summary>
		/// Standardizes the three limits and forms the three pairwise correlations before they are
		/// passed to Trivariate.
		/// </summary>
		double TrivariateVector (Vector x) {
			var va = Math.Sqrt(covarianceMatrix[0, 0]);
			var vb = Math.Sqrt(covarianceMatrix[1, 1]);
			var vc = Math.Sqrt(covarianceMatrix[2, 2]);
			var dsubi = new double[3] {
				(x[0] - mean[0]) / va,
				(x[1] - mean[1]) / vb,
				(x[2] - mean[2]) / vc
			};
			var drho = new double[3] {
				covarianceMatrix[0, 1] / (va * vb),
				covarianceMatrix[0, 2] / (va * vc),
				covarianceMatrix[1, 2] / (vb * vc)
			};
			return Trivariate(dsubi, drho);
		}

		/// <summary>
		/// Returns the deviation x - mean and L. Each row of both is divided by L's diagonal
		/// entry. For example, lii = 2 halves row i and y[i].
		/// </summary>
		double[] cholesky (Vector x, out Matrix l) {
			var n = covarianceMatrix.RowCount;
			var y = (DenseVector)(x - mean);
			l = covarianceMatrix.GetCholeskyDecomposition().LowerTriangularFactor;
			for (int i = 0; i < n; i++) {
				var lii = l[i, i];
				for (int j = 0; j < i; j++)
					l[i, j] /= lii;
				y[i] /= lii;
			}

			return y.Storage.Values;
		}

		/// <summary>
		/// Conditional-probability form of the distribution function. An (n-1)-dimensional integral
		/// over the unit cube of a product of standard normal probabilities.
		/// </summary>
		double Cdfnvax (Vector x) {
			var n = covarianceMatrix.RowCount;
			var pDist = new Func<double, double>(NormalDistribution.Standard.DistributionFunction);
			var pDinv = new Func<double, double>(NormalDistribution.Standard.InverseDistributionFunction);

			Matrix l;
			var c = cholesky(x, out l);
			var inte = new AdaptiveIntegratorND();
			// Scratch buffer shared by every integrand evaluation and overwritten on each call.
			var w = Vector.Create(n - 1);
			var d = pDist(c[0]);
			inte.Integrand = new Func<Vector, double>(delegate (Vector u) {
				// The first factor does not depend on u and is computed once outside the
				// integrand.
				var e = d;
				var product = e;
				for (int i = 1; i < n; i++) {
					w[i - 1] = pDinv(u[i - 1] * e);
					var s = c[i];
					for (int j = 0; j < i; j++)
						s -= l[i, j] * w[j];
					e = pDist(s);
					product *= e;
				}
				return product;
			});
			inte.IntegrationRule = AdaptiveIntegratorNDRule.Order9;
			inte.LowerBounds = Vector.CreateConstant(n - 1, 0);
			inte.UpperBounds = Vector.CreateConstant(n - 1, 1);
			// Stops when the estimated relative error is within 1e-8.
			inte.RelativeTolerance = 1e-8;
			inte.ConvergenceCriterion = ConvergenceCriterion.WithinRelativeTolerance;
			var result = inte.Integrate();

			return result;
		}

		double Cdf11npHa (Vector x) {
			int n = covarianceMatrix.RowCount, i, j;

			var pDist = new Func<double, double>(NormalDistribution.Standard.DistributionFunction);
			var pDinv = new Func<double, double>(NormalDistribution.Standard.InverseDistributionFunction);
			var l = new double[n - 1];

			Matrix lower;
			var ci = cholesky(x, out lower);
			var eps = 1E-05D * n;
			const int maxI = int.MaxValue;
			// For example, x of length 5 gives 5000 points. The count is capped at 100000.
			var genzSampleCount = Math.Min(100000, x.Length * 1000);

			var fv = 0.0;
			var error = 1.0;
			var d = pDist(ci[0]);
			var e = d;

			// Square roots of successive primes
			int pr = 0, dim;
			// Square roots of 2, 3, 5, … give each lattice dimension a distinct irrational step.
			for (i = 0; i < n - 1; i++) {
				pr = IntegerMath.NextPrime(pr);
				l[i] = Math.Sqrt(pr);
			}

			// Initialize variables for the sample
			var m = 12;
			// Points are split over m = 12 random shifts. For example, 5000 points give 416 per
			// shift.
			var ni = Math.Max(genzSampleCount / m, 1);
			var gs = Matrix.Create(n - 1, ni);
			var gb = Vector.Create(ni);
			var gm = Vector.Create(ni);

			var r = NumericsConfiguration.DefaultRandomNumberGenerator;

			for (dim = 0; dim < maxI; dim += genzSampleCount) {
				var vai = 0.0;
				var sum = 0.0;

				for (i = 1; i <= m; i++) {
					var eks = gb.SetValue(e);
					var ltp = gm.SetValue(e);
					for (j = 1; j <= n - 1; j++) {
						var gsCol = gs.GetRow(j - 1);
						var rnd = r.NextDouble();
						var l2 = l[j - 1];
						for (var ii = 0; ii < gsCol.Length; ii++) {
							rnd += l2;
							// The |2{t}-1| transform folds each lattice coordinate back into [0,
							// 1].
							gsCol.SetValue(Math.Abs(2 * (rnd % 1) - 1), ii);
						}
						Vector ehat = gsCol.ElementwiseMultiplyInPlace(gb).MapInPlace(pDinv);

						Vector y = gb.SetValue(ci[j]);
						gb.SubtractInPlace(lower.GetRow(j, 0, j - 1) * gs.GetSubmatrix(0, j - 1, 0, gs.ColumnCount - 1));

						var temp = gb.MapInPlace(pDist);
						var tempinter = gm.ElementwiseMultiplyInPlace(gb);
					}

					// Computes sum and adjusted sum square of QMC estimate
					d = (Stats.Mean(gm) - sum) / i;
					sum = sum + d;
					vai = (i - 2) * vai / i + d * d;
				}

				// Three standard errors of the shift means.
				vai = 3 * Math.Sqrt(vai);
				var n2 = m * ni;
				// Weights the new estimate against the previous one by their errors. On the first
				// pass error is 1.
				var b = 1 / (1 + Elementary.Pow(vai / error, 2));
				fv = fv + b * (sum - fv);
				error = Math.Sqrt(b) * vai;

				// The tolerance grows with order. For example, n = 5 gives 5e-5.
				if (error < eps) break;
			}

			return fv;
		}

		/// <summary>
		/// Calculates the distribution function at the specified value.
		/// </summary>
		/// <param name="x">
		/// A <see cref="Vector"/> that specifies the value for which the distribution function is computed.
		/// </param>
		/// <returns>
		/// The value of the distribution function at the specified value.
		/// </returns>
		/// <remarks>
		/// <para>
		/// For order one and for a variance-covariance matrix without off-diagonal terms, the result
		/// is obtained from univariate normal distribution functions. For orders two and three,
		/// dedicated bivariate and trivariate formulas are used.
		/// </para>
		/// <para>
		/// For order four, the result is obtained by adaptive multidimensional integration. For
		/// higher orders, a randomized quasi-Monte Carlo estimate is used.
		/// </para>
		/// </remarks>
		public double DistributionFunction (Vector x) {
			if (object.ReferenceEquals(x, null))
				throw new ArgumentNullException("x");

			// Normal univariate distribution
			if (mean.Length == 1)
				return NormalDistribution.DistributionFunction(x[0], mean[0], Math.Sqrt(covarianceMatrix[0, 0]));
			// A symmetric matrix that is upper triangular is diagonal, so the components are
			// independent and their marginal probabilities multiply.
			if (covarianceMatrix.IsUpperTriangular) {
				// Independent normal distributions
				var dim = x.Length;
				Func<int, double> fun;
				fun = new Func<int, double>(delegate (int i) {
					return NormalDistribution.DistributionFunction(x[i], mean[i], Math.Sqrt(covarianceMatrix[i, i]));
				});
				return Vector.Create(dim, fun).Product();
			}
			if (mean.Length == 2) {
				// Bivariate normal distribution function
				return BivariateNormalDistribution(x);
			}
			if (mean.Length == 3) {
				// Take trivariate normal integration
				return TrivariateVector(x);
			}
			// Only order 4 reaches this branch.
			if (mean.Length <= 4) {
				return Cdfnvax(x);
			}
			return Cdf11npHa(x);
		}

		/// <summary>
		/// Obtains the mean value vector of the distribution.
		/// </summary>
		/// <returns>
		/// A <see cref="Vector"/> that contains the mean value vector of the distribution.
		/// </returns>
		public override Vector GetMeans () {
			return mean;
		}

		/// <summary>
		/// Obtains the variance-covariance matrix of the distribution.
		/// </summary>
		/// <returns>
		/// A <see cref="Matrix"/> that contains the variance-covariance matrix of the distribution.
		/// </returns>
		public override SymmetricMatrix GetVarianceCovarianceMatrix () {
			return covarianceMatrix;
		}
	}
}
