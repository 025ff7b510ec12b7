/*
 * Evaluates the confluent hypergeometric functions Tricomi U(a,b,x), Kummer 1F1(a;b;x) and
 * 0F1(;b;x) in double precision. Most helpers return a bool saying whether they handled the
 * arguments and pass the value through an out parameter, so the public entry points try them one
 * after another until one accepts. Several helpers call Hypergeometric1F1 again on shifted
 * parameters, for recurrences or for the Kummer transformation e^x·M(b-a;b;-x), so 1F1 dispatch
 * re-enters itself. Kummer_Rational_approx is the fallback that never declines.
 */
namespace Extreme.Mathematics {
	using System;
	using System.Linq;
	using Extreme.Mathematics.Curves;

	/// <summary>
	/// Provides functions for some special functions of mathematics.
	/// </summary>
	public static partial class Special {
		#region Private methods

		/// <summary>
		/// Handles only integer b with max(|a|,b)·x below 4, using the logarithmic series for U
		/// with digamma-weighted terms plus a finite polynomial part; otherwise it returns false
		/// and leaves result NaN.
		/// </summary>
		private static bool Kummer_ySmallPositiveInteger(double a, double b, double x, out double result) {
			result = double.NaN;
			// A NaN product also makes useL true. Example: a=1, b=2, x=1.5 gives 3, so the series
			// is used; a=3, b=2, x=1.5 gives 4.5, so the method returns false.
			bool useL = !(Math.Max(Math.Abs(a), b) * x >= 4);

			if (useL) {
				int m = (int)b;

				if (m == b) {
					if (m <= 0) {
						// b is zero or negative integer
						m = -m;
						double t1, t2, t3, term;

						// Here m has been negated and is now non-negative. t1 is (-1)^m/Gamma(a),
						// and t2 is the log term built from 1F1(a+m+1; m+2; x).
						t1 = ((IntegerMath.IsOdd(m) ? -1 : 1) / Gamma(a));
						t2 = Math.Log(x) * Elementary.Pow(x, m + 1) / Factorial(m + 1) * Special.Hypergeometric1F1(a + m + 1, m + 2, x);

						int k = 1;
						term = Elementary.Pow(x, m + 1) / Factorial(m + 1);
						t3 = term * (Special.Digamma(a + m + 1) - Special.Digamma(m + 2) - Special.Digamma(1));
						double h;
						do {
							h = t3;
							// term_k = term_(k-1)·(a+m+k)·x/(k·(k+m+1)), and each term is weighted
							// by a difference of three digammas; the loop ends when t3 stops
							// changing or becomes NaN.
							term = term * (a + m + k + 1 - 1) * x / ((double)k * (k + m + 1));
							t3 += term * (Special.Digamma(a + k + m + 1) - Special.Digamma(k + m + 2) - Special.Digamma(k + 1));
							k++;
						} while (t3 != h && !Double.IsNaN(t3));

						// This is the finite part. For m=0 the while loop is empty, term is -1 and
						// u is 1/a, so sum becomes -1/a.
						double u = 1 / Pochhammer(a, m + 1);
						term = ((IntegerMath.IsOdd(m) ? 1 : -1) * Factorial(m));
						double sum = term;
						k = 1;
						while (k <= m) {
							term = term * -x * (a + k - 1) / ((double)k * (m - k + 1));
							sum += term;
							k++;
						}
						sum = u * sum;

						result = t1 * (t2 + t3 - sum);
					} else {
						// b is positive integer
						double t1, t2, t3;

						// With b = m ≥ 1 the prefactor is (-1)^m / (Gamma(a-m+1)·(m-1)!).
						t1 = ((IntegerMath.IsOdd(m) ? -1 : 1) / Gamma(a - (m - 1)) / Factorial(m - 1));
						t2 = Math.Log(x) * Special.Hypergeometric1F1(a, m, x);
						t3 = 1;

						double h, t, u;
						// t starts as psi(a)-psi(1)-psi(m) and is then advanced with psi(z+1) =
						// psi(z) + 1/z, so the loop needs no further Digamma calls.
						t = Special.Digamma(a) - Special.Digamma(1) - Special.Digamma(m);
						u = t3 * t;

						int k = 1;
						do {
							h = u;
							t3 = t3 * (a + k - 1) * x / ((double)k * (k + m - 1));
							t += 1d / (a + k - 1) - 1d / k - 1d / (k + m - 1);
							u += t3 * t;
							k++;
						} while (u != h && !Double.IsNaN(u));

						t3 = 1;
						k = 1;
						t = 0;
						// Finite sum over k < m; for m = 1 it is empty and t stays 0. Each term is
						// (k-1)! (1-a+k)_(m-1-k) / ((m-1-k)! x^k), divided by Gamma(a) below.
						while (k < m) {
							t3 = Factorial(k - 1) * Pochhammer(1 - a + k, m - 1 - k) / (Factorial(m - 1 - k) * Elementary.Pow(x, k));
							t += t3;
							k++;
						}

						result = t1 * (t2 + u) + t / Gamma(a);
					}

					return true;
				}
			}

			// Reached for non-integer b or when max(|a|,b)·x ≥ 4.
			return false;
		}

		/// <summary>
		/// Ascending series for U after splitting b into an integer nb and a remainder b0. The
		/// finite polynomial part goes into sum, and the infinite part is added term by term until
		/// a term falls below eps relative to the result.
		/// </summary>
		private static bool HypergeometricUAscendingSeries(double a, double b, double x, out double result) {
			double eps = FortranLibrary.D1Mach(3);
			// nb is b moved by 0.5 away from zero before AInt, and b0 = b - nb is the small
			// remainder that controls the division by b0 below.
			int nb = (int)FortranLibrary.AInt(b + 0.5);
			if (b < 0) nb = (int)FortranLibrary.AInt(b - 0.5);
			double b0 = b - nb;
			double logx = Math.Log(x);
			double xPowB0 = Math.Exp(-b0 * logx);
			double sum, term;

			// When nb < 1 the finite part has -nb terms, scaled by Pochhammer1(1+a-b, -a).
			// Otherwise it has nb-1 terms scaled by Gamma(b-1)/Gamma(a)·x^(1-b); for nb = 1 it is
			// zero.
			if (nb < 1) {
				term = 1;
				sum = 1;
				for (int k = 1; k <= -nb; k++) {
					double k1 = k - 1;
					term *= (a + k1) * x / ((b + k1) * (k1 + 1));
					sum += term;
				}
				sum = Pochhammer1(1 + a - b, -a) * sum;
			} else {
				int m = nb - 2;
				if (m < 0) {
					sum = 0;
				} else {
					term = 1;
					sum = 1;
					for (int k = 1; k <= m; k++) {
						double xk = k;
						term *= (a - b + xk) * x / ((1 - b + xk) * xk);
						sum += term;
					}
					sum = Gamma(b - 1) / Gamma(a) * Elementary.Pow(x, 1 - nb) * xPowB0 * sum;
				}
			}

			// The infinite series starts at index 1-nb when nb < 1, so the terms the finite part
			// already covers are skipped.
			int start = nb < 1 ? 1 - nb : 0;
			double xn = start;
			double factor = (IntegerMath.IsOdd(nb) ? -1 : 1) * Math.Pow(x, xn) / Gamma(a - b + 1);
			// The factor b0·pi/sin(b0·pi) tends to 1 as b0 goes to 0, so it is left out when b0 is
			// exactly zero to avoid 0/0.
			if (b0 != 0) factor *= b0 * Math.PI / Math.Sin(b0 * Math.PI);

			double pochhammerA = Pochhammer(a, xn);
			double inverseGamma1 = 1 / Gamma(xn + 1);
			double inverseGammaN = 1 / Gamma(nb + xn);
			double b1 = factor * Pochhammer(a, xn - b0) * inverseGammaN / Gamma(xn + 1 - b0);

			// When x^(-b0) is far from 1, the two series a1 and b1 are summed separately and
			// divided by b0. Otherwise the combined form below keeps that difference from
			// cancelling.
			if (Math.Abs(xPowB0 - 1) > 0.5) {
				double a1 = factor * pochhammerA / Gamma(b + start) * inverseGamma1 / b0;
				b1 = xPowB0 * b1 / b0;
				result = sum + a1 - b1;
				for (int k = 1; k < 1000; k++) {
					double xk = start + k;
					double xk1 = start + k - 1;
					a1 = (a + xk1) * a1 * x / ((b + xk1) * xk);
					b1 = (a + xk1 - b0) * b1 * x / ((nb + xk1) * (xk - b0));
					term = a1 - b1;
					result += term;
					if (Math.Abs(term) < eps * Math.Abs(result)) return true;
				}
				// This branch throws after 999 terms, while the combined branch returns false
				// instead.
				throw new Extreme.Mathematics.Algorithms.ConvergenceException("No convergence in 1000 terms of the ascending series.");
			}

			// In the combined form, Pochhammer1 differences and logFactor stay finite as b0 goes
			// to 0.
			double pochhammer1A = Pochhammer1(a + xn, -b0);
			double pochhammer1N = Pochhammer1(xn + 1 - b0, b0);
			double c0 = factor * pochhammerA * inverseGammaN * inverseGamma1 * (-Pochhammer(b + xn, -b0) + pochhammer1A - pochhammer1N + b0 * pochhammer1A * pochhammer1N);
			// -ExpMinus1(-b0·log x)/b0 equals (1 - x^(-b0))/b0, which tends to log x; at b0 = 0
			// log x is used directly.
			double logFactor = b0 == 0 ? logx : -Elementary.ExpMinus1(-b0 * logx) / b0;
			result = sum + c0 + logFactor * b1;
			double xnb = nb;
			for (int k = 1; k < 1000; k++) {
				double xk = start + k;
				double xk1 = start + k - 1;
				b1 = (a + xk1 - b0) * b1 * x / ((xnb + xk1) * (xk - b0));
				c0 = (a + xk1) * c0 * x / ((b + xk1) * xk) - ((a - 1) * (xnb + 2 * xk - 1) + xk * (xk - b0)) * b1 / (xk * (b + xk1) * (a + xk1 - b0));
				term = c0 + logFactor * b1;
				result += term;
				if (Math.Abs(term) < eps * Math.Abs(result)) return true;
			}
			// Returning false with a partial sum lets HypergeometricU fall through to the next
			// method.
			return false;
		}

		#endregion

		#region Hypergeometric confluent function ('U')

		/// <summary>
		/// Computes the confluent hypergeometric function (Tricomi form) U(a,b,x) for integer parameters.
		/// </summary>
		public static double HypergeometricU(int a, int b, double x) {
			// factor stays 1, so each return gives the bare value. Example: a=-1, b=2, x=5 returns
			// x-b = 3.
			double factor = 1;

			// Start of special cases
			if (a == 0) return factor;

			if (a == -1) return (x - b) * factor;

			if (b == a + 1) return factor * Elementary.Pow(x, -a);

			// For b = a, U(a,a,x) = e^x·IncompleteGamma(1-a, x).
			if (b == a) return factor * Math.Exp(x) * Special.IncompleteGamma(1 - a, x);

			double result;

			// The integer overload never uses the ascending series or the classical summation, and
			// it yields NaN when neither helper accepts.
			if (UAsymptoticForLargeArguments(a, b, x, out result)) return factor * result;
			if (Kummer_ySmallPositiveInteger(a, b, x, out result)) return factor * result;

			return double.NaN;
		}

		#endregion

		#region A&S 13.1.2

		/// <summary>
		/// Computes the confluent hypergeometric function (Tricomi form) U(a,b,x).
		/// </summary>
		public static double HypergeometricU(double a, double b, double x) {
			return HypergeometricU(a, b, x, true);
		}

		private static double HypergeometricU(double a, double b, double x, bool useSeries) {
			// U has a singularity at x = 0 for these cases, and the code returns positive infinity
			// there.
			if (x == 0d) return double.PositiveInfinity;

			double result;

			if (UAsymptoticForLargeArguments(a, b, x, out result)) return result;

			// The order is asymptotic form, then ascending series, then the integer-b log series,
			// and finally the classical summation, whose bool is ignored.
			if (useSeries && HypergeometricUAscendingSeries(a, b, x, out result)) return result;
			if (Kummer_ySmallPositiveInteger(a, b, x, out result)) return result;

			Kummer_ClassicalSummation(a, b, x, out result);

			return result;
		}

		/// <summary>
		/// Uses U = pi/sin(pi·b)·[M(a;b;x)/(Gamma(1+a-b)Gamma(b)) -
		/// x^(1-b)·M(1+a-b;2-b;x)/(Gamma(a)Gamma(2-b))], summing both 1F1 series together in t1 and
		/// t2.
		/// </summary>
		private static bool Kummer_ClassicalSummation(double a, double b, double x, out double result) {
			double m1 = 1 + a - b;
			double g1 = Gamma(a), h1 = Gamma(b), g2 = Gamma(m1), g3 = Gamma(2 - b);
			// For integer b, sin(pi·b) is zero or nearly so and s blows up, which is why integer b
			// is tried earlier by other methods.
			double s = Math.PI / Math.Sin(Math.PI * b), t1 = s / (g2 * h1), t2 = s * Math.Pow(x, 1 - b) / (g1 * g3);

			result = t1 - t2;

			double h;
			int k = 1;
			// The k ≤ 2 test forces at least two passes, so a first difference t1 - t2 that
			// happens to equal the previous result does not stop the sum early.
			do {
				h = result;
				t1 *= (a + (k - 1)) * x / (k * (b + (k - 1)));
				t2 *= (a - b + k) * x / (k * (1 - b + k));
				result += t1 - t2;

				k++;
			} while ((result != h || k <= 2) && !Double.IsNaN(result));
			return true;
		}

		#endregion

		#region Hypergeometric0F1

		/// <summary>
		/// Computes the Hypergeometric function 0F1(;b;x) by evaluating the defining
		/// series directly.
		/// </summary>
		public static double Hypergeometric0F1(double b, double x) {
			if (Double.IsNaN(b)) return b;
			if (Double.IsNaN(x)) return x;

			if (x == 0) return 1;
			// For b a non-positive integer, a denominator b+k-1 reaches zero.
			if (b == (int)b && b <= 0) return double.NaN;

			double n = 1, sum = n, h;
			bool loopCompleted = true;

			for (int k = 1; loopCompleted; k++) {
				h = sum;
				// term_k = term_(k-1)·x/(k·(b+k-1)). Example: b=1, x=1 gives 1 + 1 + 1/4 + 1/36 +
				// ... ≈ 2.2796.
				n = n * x / (k * (b + k - 1));
				sum += n;
				loopCompleted = sum != h;
			}

			return sum;
		}

		#endregion

		#region Hypergeometric1F1

		/// <summary>
		/// Returns +1 for even sn and -1 for odd sn; the low-bit test also works for negative
		/// values in two's complement.
		/// </summary>
		private static int TruncatedHypergeometric1F10_sign(int sn) {
			return ((sn & 1) == 0 ? 1 : -1);
		}
		/// <summary>
		/// Computes the confluent hypergeometric function 1F1(a;b;x).
		/// </summary>
		public static double Hypergeometric1F1(double a, double b, double x) {
			double result;

			// Start of special cases

			if (Double.IsNaN(a)) return a;
			if (Double.IsNaN(b)) return b;
			if (Double.IsNaN(x)) return x;

			if (x == 0) return 1;

			// b = 0 is tested before a = 0, so 1F1(0;0;x) is NaN rather than 1.
			if (b == 0) return double.NaN;
			if (a == 0) return 1;

			if (a == b) return Math.Exp(x);

			// End of special cases

			int ia = (int)a;
			int ib = (int)b;

			if (a == ia) {
				// a is an integer
				if (b == ib) {
					// Both parameters are integers; Kummer_finite_ib settles negative b and
					// declines positive b.
					if (Kummer_finite_ib((int)a, (int)b, x, out result)) return result;
				}

				// The terminating polynomial is evaluated inside out. Example: a=-1, b=1, x=2
				// starts at k=2 with a zero factor, then k=1 gives 1 + (-2)·1 = -1.
				if (a < 0 && a > -20) {
					// Sum up the terminating series
					result = 1;
					double n;

					for (int k = 1 - ia; k >= 1; k--) {
						n = (a + k - 1) * x / ((b + k - 1) * k);
						result = 1 + n * result;
					}

					return result;
				}

				// Kummer transformation M(a;b;x) = e^x·M(b-a;b;-x) for integer a ≤ -20, which
				// makes the first parameter positive.
				if (a < 0 && b > a) return Math.Exp(x) * Hypergeometric1F1(b - a, b, -x);

				if (Kummer_i_a(a, b, x, out result)) return result;

				if (Math.Abs(b - a) < 20 && Kummer_IntegerA(ia, b, x, out result)) return result;
			}

			if (Kummer_i_a(a, b, x, out result)) return result;

			// Uses M(a;2a;x) = e^(x/2)·0F1(;a+1/2;x²/16). Example: a=1, x=2 gives e·sinh(1) ≈
			// 3.1945 = (e²-1)/2.
			if (b == 2 * a) {
				return Math.Exp(x / 2) * Hypergeometric0F1(a + 0.5, 0.0625 * x * x);
			}

			if (Kummerii(a, b, x, out result)) return result;


			// When b-a is an integer, Kummer_y_a receives that integer in place of b.
			int ibma = (int)(b - a);
			if (ibma == (b - a)) {
				if (Kummer_y_a(a, ibma, x, out result)) return result;
			}

			if (a < 0 && b > a) return Math.Exp(x) * Hypergeometric1F1(b - a, b, -x);

			if (a > 0 && b < 0 && x < 0) return Kummer_Rational_approx(a, b, x);

			if (Kummer_Uform_smallb(a, b, x, out result)) return result;

			// This is the last attempt for negative x before the rational approximation.
			if (x < 0) return Math.Exp(x) * Hypergeometric1F1(b - a, b, -x); // if still not found, use 13.1.27

			return Kummer_Rational_approx(a, b, x);
		}

		/// <summary>
		/// The parameter b here is the integer b-a of the caller, so a1 = a + b recovers the
		/// caller's b.
		/// </summary>
		private static bool Kummer_y_a(double a, int b, double x, out double result) {
			result = double.NaN;
			double a1 = a + b;

			if (b == 1)
				result = Gamma(a + 1) * Math.Pow(-x, -a) * RegularizedGammaP(a, -x);
			else if (b == -1)
				result = Math.Exp(x) * (1 + x / a1);
			else if (b < 0) {
				// For large a·x relative to a1, the code sums the finite polynomial
				// e^x·M(a1-a;a1;-x), which has a-a1 terms; each pass of the loop adds up to two of
				// them.
				if (a * x <= -100 * a1) {
					double k1 = 1, sum = k1;
					int k = 1;
					while (k <= a - a1) {
						result = sum;
						k1 *= (a1 - a + k - 1) * -x / (k * (a1 + k - 1));
						if (k < a - a1) {
							sum += k1 * (1 + -x * (a1 - a + k) / ((k + 1) * (a1 + k)));
							k1 *= -x * (a1 - a + k) / ((k + 1) * (a1 + k));
							k += 1;
						} else
							sum += k1;
						if (sum == result) break;
						k++;
					}
					result = Math.Exp(x) * sum;
				} else {
					// Otherwise it recurs upward in a from M(a1;a1;x) = e^x and M(a1+1;a1;x) =
					// e^x(1+x/a1) with the three-term relation in a. Each step yields
					// M(a1+k;a1;x).
					double t1, t2, t3, sum = Math.Exp(x);
					t1 = sum * (1 + x / a1);
					int k = 2;
					// The loop ends at k = -b, so t1 is M(a;a1;x). Example: a=3, b=-2, a1=1 runs
					// once, for k=2.
					while (k + b <= 0) {
						t2 = ((2d * (a1 + k) - a1 + x - 2) * t1 + (1 - (a1 + k) + a1) * sum) / (a1 + k - 1);
						sum = t1;
						t1 = t2;
						k++;
					}
					result = t1;
				}
			} else return false;

			return true;
		}

		/// <summary>
		/// For a = 1 with x &gt; 0 and b &gt; 1 it uses the incomplete-gamma closed form. For
		/// larger integer a it recurs upward from M(0;b;x)=1 and M(1;b;x).
		/// </summary>
		private static bool Kummer_IntegerA(int a, double b, double x, out double result) {
			result = double.NaN;

			if (a == 1) {
				if (x > 0 && b > 1) {
					result = (b - 1) * Math.Pow(x, 1 - b) * Math.Exp(x) * Gamma(b - 1) * RegularizedGammaP(b - 1, x);
					return true;
				}
				return false;
			}

			if (a <= 1) return false;

			// next = ((2k-b+x-2)·M(k-1) + (b-k+1)·M(k-2))/(k-1), giving M(k;b;x).
			double previous = 1, current = Hypergeometric1F1(1, b, x);
			// The recurrence is used only when M(1;b;x) is at least 1.5; otherwise the method
			// declines.
			if (current < 1.5) return false;

			for (int k = 2; k <= a; k++) {
				double next = ((2d * k - b + x - 2) * current + (1 - k + b) * previous) / (k - 1);
				previous = current;
				current = next;
			}

			result = current;
			return true;
		}

		/// <summary>
		/// Accepts every positive a and b. It moves the second parameter by n = floor(a-b) with a
		/// three-term recurrence in b, starting from two 1F1 values near c = b+n.
		/// </summary>
		private static bool Kummer_Uform_smallb(double a, double b, double x, out double result) {
			result = double.NaN;

			if (!(a > 0 && b > 0)) return false;

			// n = floor(a-b) decides the direction of the recurrence in b. For |n| <= 1 the
			// rational approximation is used instead.
			int n = (int)Math.Floor(a - b);
			// Example: a=5.5, b=1.2 gives n=4 and c=5.2. The loop starts from M(a;5.2) and
			// M(a;4.2) and steps down to the second parameter 1.2.
			if (n > 1) {
				double c = b + n;
				double previous = Hypergeometric1F1(a, c, x), current = Hypergeometric1F1(a, c - 1, x);
				for (int k = 2; k <= n; k++) {
					double next = ((c - k + x) * current + (a - (c - k) - 1) * x * previous / (c - k + 1)) / (c - k);
					previous = current;
					current = next;
				}
				result = current;
			} else if (n < -1) {
				// For n < -1 the loop runs -n-1 times upward from c and c+1, so it ends at second
				// parameter c - n = b.
				double c = b + n;
				double previous = Hypergeometric1F1(a, c, x), current = Hypergeometric1F1(a, c + 1, x);
				for (int k = 2; k + n <= 0; k++) {
					double next = ((1 - (c + k)) * (c + k + x - 2) * current + (1 - (c + k)) * (2 - (c + k)) * previous / (c + k + 1)) / ((a - (c + k) + 1) * x);
					previous = current;
					current = next;
				}
				result = current;
			} else result = Kummer_Rational_approx(a, b, x);

			return true;
		}

		/// <summary>
		/// Both parameters are integers. The method settles x = 0, a = b, b = 0, a = 0 and negative
		/// b, and returns false for positive b.
		/// </summary>
		private static bool Kummer_finite_ib(int a, int b, double x, out double result) {
			double n, a0 = 1, a1 = 0;

			result = double.NaN;

			if (x == 0) {
				result = 1;
				return true;
			}

			if (a == b) {
				result = Math.Exp(x);
				return true;
			}

			if (b == 0) {
				result = double.NaN;
				return true;
			}

			if (a == 0) {
				result = 1;
				return true;
			}

			if (b < 0) {
				// With a < b < 0 the denominator (b)_k reaches zero before (a)_k ends the series,
				// so true is returned with NaN.
				if (a < b) return true;
				// For a > 0 the series never terminates while b is a negative integer, so the
				// result is also NaN.
				if (!(a < 0 || a <= 0)) return true;

				// For negative x the Kummer transformation flips the sign of x. b-a stays a
				// negative integer larger than b, so the polynomial still terminates.
				if (x < 0) {
					a0 = Math.Exp(x);
					a = b - a;
					x = -x;
				}

				a1 = 1;
				for (int k1 = 1 - a; k1 >= 1; k1--) {
					n = (a + k1 - 1) * x / ((double)(b + k1 - 1) * k1);
					a1 = 1 + n * a1;
				}
				result = a1 * a0;
				return true;
			}

			return false;
		}

		/// <summary>
		/// Sums the defining series of M directly when a, b and x are modest. If instead b-a, b and
		/// x are modest, it sums the Kummer-transformed series, and otherwise it returns false.
		/// </summary>
		private static bool Kummer_i_a(double a, double b, double x, out double result) {
			result = double.NaN;
			double a0 = 1, b1 = 0;

			bool direct = (Math.Abs(a) < 10 && b < 10 && Math.Abs(x) < 10) || Math.Abs(a) * Math.Abs(x) < Math.Abs(b) || (Math.Abs(a) < Math.Abs(b) && Math.Abs(x) < 10);
			if (!direct) {
				if ((Math.Abs(b - a) < 10 && Math.Abs(b) < 10 && Math.Abs(x) < 10) || Math.Abs(b - a) * Math.Abs(x) < Math.Abs(b) || (Math.Abs(b - a) < Math.Abs(b) && Math.Abs(x) < 10)) {
					// Because a0 starts at e^x, every term carries that factor, so the final sum
					// needs no further scaling.
					a0 = Math.Exp(x);
					a = b - a;
					x = -x;
				} else {
					result = double.NaN;
					return false;
				}
			}

			result = a0;
			double oldValue;

			for (int k1 = 1; ; k1++) {
				oldValue = result;
				b1 = (a + (k1 - 1)) * x / (k1 * (b + (k1 - 1)));
				a0 *= b1;
				result += a0;

				// Stops when adding a term no longer changes the sum or the sum becomes NaN; no
				// iteration limit is imposed.
				if (result == oldValue || Double.IsNaN(result)) break;
			}

			return true;
		}

		/// <summary>
		/// Tries Kummer_i_b_series first. For |x| &lt; 50 it then adds the two asymptotic parts,
		/// e^x·x^(a-b)·Gamma(b)/Gamma(a)·2F0(b-a,1-a;;1/x) and
		/// (-x)^(-a)·Gamma(b)/Gamma(b-a)·2F0(a,a-b+1;;-1/x), each only when its condition holds.
		/// </summary>
		private static bool Kummerii(double a, double b, double x, out double result) {
			if (Kummer_i_b_series(a, b, x, out result)) return true;

			if (!(Math.Abs(x) < 50)) return false;

			bool found = false;
			result = 0;
			int ibma = (int)(b - a);

			// The first part is skipped for non-positive integer a, where 1/Gamma(a) is zero. For
			// negative x it requires integer b-a, because it uses (-1)^(b-a).
			if (((int)a != a || a > 0) && (b - a) * (1 - a) / x > -2 && (x > 0 || ibma == b - a)) {
				double logTerm = 0, factor = 1;
				factor *= HypergeometricFunctionForNegativeRealArguments(b - a, 1 - a, 1 / x);
				logTerm += x;
				if (x > 0) {
					logTerm -= Math.Log(x) * (b - a);
				} else {
					logTerm -= Math.Log(-x) * (b - a);
					factor *= Math.Pow(-1, b - a);
				}
				// Large arguments move the gamma ratio into the exponent via LogGamma, so Gamma
				// itself does not overflow.
				if (Math.Max(b, a) < MaxGammaArgument)
					factor *= Gamma(b) / Gamma(a);
				else
					logTerm += LogGamma(b) - LogGamma(a);
				result = Math.Exp(logTerm) * factor;
				found = true;
			}

			// The second part is skipped when b-a is a non-positive integer, where 1/Gamma(b-a) is
			// zero.
			if ((ibma != b - a || ibma > 0) && a * (1 - b + a) <= 2 * Math.Abs(x)) {
				double logTerm = 0;
				double factor = Math.Pow(-x, -a) * HypergeometricFunctionForNegativeRealArguments(a, a - b + 1, -1 / x);
				if (Math.Max(b, b - a) < MaxGammaArgument)
					factor *= Gamma(b) / Gamma(b - a);
				else
					logTerm += LogGamma(b) - LogGamma(b - a);
				result = result + Math.Exp(logTerm) * factor;
				found = true;
			}

			return found;
		}

		/// <summary>
		/// Computes M = e^(ax/b)·Σ A_k with A_0=1, A_1=0, A_2=c/(2(b+1)). It requires a0 ≠ 0; the
		/// case b = 2a, which makes a0 zero, is caught earlier by the 0F1 branch of
		/// Hypergeometric1F1.
		/// </summary>
		private static bool Kummer_i_b_series(double a, double b, double x, out double result) {
			double a0 = (b - 2 * a) * x / b;
			double c = a * (b - a) * x * x / (b * b);

			if (a0 != 0 && Math.Abs(c) < 200 * Math.Abs(b) && Math.Abs(a0) < 10 * Math.Abs(b)) {
				double previous = 0;
				double a1 = c / (2 * (b + 1));
				double sum = 1 + a1;
				double h = 0;
				int k = 2;
				while (true) {
					double oldSum = sum;
					// A_(k+1) = (k·a0·A_k + c·A_(k-1)) / ((k+1)(k+b)).
					double a9 = (k * a0 * a1 + c * previous) / ((k + 1) * (k + b));
					sum += a9;
					h = Math.Max(h, sum);
					if (sum == oldSum || Math.Abs(sum) < 1e-8 * h) break;
					previous = a1;
					a1 = a9;
					k++;
				}

				// If the loop stopped because the sum fell below 1e-8 of its largest value,
				// cancellation has ruined it and the method declines.
				if (Math.Abs(sum) > 1e-8 * h) {
					result = Math.Exp(a * x / b) * sum;
					return true;
				}
			}

			result = double.NaN;
			return false;
		}

		/// <summary>
		/// Builds numerator and denominator sequences with the same four-term recurrence in z = -x
		/// and returns their ratio once two successive ratios are exactly equal. No iteration limit
		/// is applied.
		/// </summary>
		private static double Kummer_Rational_approx(double a, double b, double z) {
			z = -z;
			double z3 = z * z * z;
			double b0 = 1, b1 = 1 + (a + 1) / (2 * b) * z, b2 = 1 + (a + 2) * z / (2 * (b + 1)) * (1 + (a + 1) * z / (6 * b));
			double a0 = 1, a1 = b1 - (a * z) / b;
			double a2 = b2 - (a * z) / b * (1 + (a + 2) * z / (2 * (b + 1))) + a * (a + 1) * z * z / (2 * b * (b + 1));
			double f = 0, f1 = a2 / b2;
			int i = 3, i1;

			while (true) {
				f = f1;
				i1 = 2 * i - 3;
				double t1 = (i - a - 2) / (2 * i1 * (i + b - 1));
				double t2 = (i + a) * (i + a - 1) / (4 * (2 * i - 1) * i1 * (i + b - 2) * (i + b - 1));
				double t3 = -(i + a - 2) * (i + a - 1) * (i - a - 2) / (8 * i1 * i1 * (2 * i - 5) * (i + b - 3) * (i + b - 2) * (i + b - 1));
				double t4 = -(i + a - 1) * (i - b - 1) / (2 * i1 * (i + b - 2) * (i + b - 1));
				double a3 = (1 + t1 * z) * a2 + (t4 + t2 * z) * z * a1 + t3 * z3 * a0;
				double b3 = (1 + t1 * z) * b2 + (t4 + t2 * z) * z * b1 + t3 * z3 * b0;
				f1 = a3 / b3;

				if (f1 == f) break;

				b0 = b1;
				b1 = b2;
				b2 = b3;

				a0 = a1;
				a1 = a2;
				a2 = a3;

				// All six values are scaled by one common factor, so the ratio is unchanged while
				// the values stay within double range.
				if (Math.Abs(a2) > 1e38 || Math.Abs(b2) > 1e38) {
					double scale = 1 / Math.Max(Math.Abs(a2), Math.Abs(b2));
					b0 *= scale;
					b1 *= scale;
					b2 *= scale;
					a0 *= scale;
					a1 *= scale;
					a2 *= scale;
				} else if (Math.Abs(a2) < 1e-38 || Math.Abs(b2) < 1e-38) {
					double scale = 1 / Math.Min(Math.Abs(a2), Math.Abs(b2));
					b0 *= scale;
					b1 *= scale;
					b2 *= scale;
					a0 *= scale;
					a1 *= scale;
					a2 *= scale;
				}

				i++;
			}

			return f1;
		}

		/// <summary>
		/// Backward recurrence for n+2 Chebyshev coefficients, seeded at the top index and run
		/// downward. Example: n=3 gives 5 entries; index 4 is seeded and the loop fills indices 3
		/// to 0.
		/// </summary>
		private static ChebyshevSeries ComputeChebyshevSequence(double a, double b, double x, int n) {
			double c = 4 / x, previous2 = 0, previous1 = 0, current = 1e-20;

			int m = n + 1, l = n + 2;
			double[] aks = new double[l];
			int index = l - 1;
			// The seed only sets an arbitrary scale, which the normalisation below removes.
			aks[index] = 1e-20;

			double e = m, u2 = l, x0 = e + a, x1 = e + 3 - a;

			for (int i = 1; i <= m; i++) {
				e--;
				u2--;
				x0--;

				double u0 = 1 / (e + 2);
				x1--;
				index--;
				aks[index] = u2 * (((e + b) * c - x1 * u0) * current + (c * (e + 3 - b) + x0 / u2) * previous1 + x1 * u0 * previous2) / x0;
				previous2 = previous1;
				previous1 = current;
				current = aks[index];
			}

			// With the first coefficient halved, the alternating sum is the series value where
			// each T_k equals (-1)^k; dividing by it makes that value 1, and the first coefficient
			// is then restored.
			aks[0] *= 0.5;

			double sum1 = aks[0];

			double term = 1.0;

			for (int i = 2; i <= l; i++) {
				sum1 -= term * aks[i - 1];
				term = -term;
			}

			for (int i = 1; i <= l; i++) {
				aks[i - 1] /= sum1;
			}

			aks[0] *= 2;

			return new ChebyshevSeries(0, 1, aks);
		}

		/// <summary>
		/// Partial sum of the 2F0(a,b;;x) series. Here sum holds the current term and term holds
		/// the running total.
		/// </summary>
		private static double HypergeometricFunctionForNegativeRealArguments(double a, double b, double x) {
			double sum = 1;
			double term = sum;
			for (int kk = 1; ; kk++) {
				double u12 = term;
				double term1 = (a + kk - 1) * (b + kk - 1) * x / kk;
				// After 100 terms, summing stops as soon as a term ratio exceeds 1 in magnitude,
				// so the divergent tail is cut off and the partial total is returned.
				if (kk <= 100 || !(Math.Abs(term1) > 1)) {
					sum *= term1;
					term += sum;
					if (term == u12)
						break;
				} else
					break;
			}

			return term;
		}

		/// <summary>
		/// Partial sum of the series with term ratio (a+k-1)(b+k-1)x/(k(c+k-1)(e+k-1)(f+k-1)),
		/// using the same stopping rule as the 2F0 sum.
		/// </summary>
		private static double KummerIForPosReal(double a, double b, double c, double e, double f, double x) {
			double t = 1, u1 = t;
			for (int k = 1; ; k++) {
				double u12 = u1;
				double t1 = (a + k - 1) * (b + k - 1) * x / (k * (c + k - 1) * (e + k - 1) * (f + k - 1));
				if (k <= 100 || !(Math.Abs(t1) > 1)) {
					t *= t1;
					u1 += t;
					if (u1 == u12)
						break;
				} else
					break;
			}

			return u1;
		}
		#endregion

	} // Class Special

} // Namespace
