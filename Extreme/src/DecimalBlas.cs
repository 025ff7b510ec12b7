/*
 * Level-1 vector kernels for decimal arrays: in-place scaling, adding a multiple of one vector to
 * another, dot product, swap, copy, Euclidean norm, sum of absolute values, position of the
 * largest magnitude, and plain and modified plane rotations. Each reads n elements at offset + i *
 * increment. The methods share no state. The rotation builders produce values for the matching
 * apply methods: c and s from KC(ref a, ref b, ref c, ref s) feed MC, and the five-entry param
 * array filled by the modified builder is read by the param-taking KC.
 */
#region Using directives
using System;
using Extreme.Mathematics.Generic.LinearAlgebra.Implementation;
#endregion

namespace Extreme
{
	/// <summary>
	/// Arithmetic is decimal, so a product beyond decimal's range throws OverflowException rather
	/// than becoming infinity; the norm and rotation code divide by a scale before squaring.
	/// </summary>
	class DecimalBlas : GenericBlas<decimal>
	{
		/// <summary>
		/// Rescaling bounds for the modified rotation builder; GamSquared is Gam * Gam (4096 * 4096
		/// = 16777216).
		/// </summary>
		private const decimal Gam = 4096.0m;
		private const decimal GamSquared = 16777216.0m;

		public DecimalBlas()
		{

		}

		#region IGenericBlas<T> Members

		/// <summary>
		/// Multiplies n strided elements of x by alpha in place; alpha 1 returns at once, and alpha
		/// 0 stores zeros instead of multiplying.
		/// </summary>
		public void KC(int n, decimal alpha, decimal[] x, int xOffset, int incx)
		{
			int i;

			if ((x == null))
				throw new System.ArgumentNullException("x");

			if ((n <= 0))
				return;

			if (alpha == 1)
			{
				return;
			}
			else if (alpha == 0)
			{
				for (i = 0; (i < n); i++)
				{
					x[(xOffset + (i * incx))] = 0;
				}

				return;
			}

			for (i = 0; (i < n); i++)
			{
				x[(xOffset + (i * incx))] = (alpha * x[(xOffset + (i * incx))]);
			}

			return;
		}

		/// <summary>
		/// Adds alpha * x to y element by element, leaving x unchanged; alpha 0 returns before
		/// touching y.
		/// </summary>
		public void KC(int n, decimal alpha, decimal[] x, int xOffset, int incx, decimal[] y, int yOffset, int incy)
		{
			int i;

			if ((x == null))
				throw new System.ArgumentNullException("x");

			if ((y == null))
				throw new System.ArgumentNullException("y");

			if ((n <= 0))
				return;

			if ((alpha == 0))
				return;

			for (i = 0; (i < n); i++)
			{
				y[(yOffset + (i * incy))] = (y[(yOffset + (i * incy))] + (alpha * x[(xOffset + (i * incx))]));
			}

			return;
		}

		/// <summary>
		/// Returns the sum of x[i] * y[i] over n elements, or 0 when n is zero or negative.
		/// </summary>
		public decimal KC(int n, decimal[] x, int xOffset, int incx, decimal[] y, int yOffset, int incy)
		{
			decimal dot;
			decimal sum;
			int i;
			int ix;
			int iy;
			int remainder;
			int start;

			if ((x == null))
				throw new System.ArgumentNullException("x");

			if ((y == null))
				throw new System.ArgumentNullException("y");

			i = 0;
			ix = 0;
			iy = 0;
			remainder = 0;
			start = 0;
			dot = 0;
			sum = 0;
			if ((n <= 0))
				return dot;

			// code for increment equal to 1.

			if (((incx == 1) && (incy == 1)))
			{
				// Unit strides sum n % 5 products singly so the rest split into blocks of five;
				// for n = 12 indices 0 and 1 go here, then the block loop (1-based i, hence the
				// -1) covers 2..6 and 7..11.
				remainder = (n % 5);
				for (i = 1; (i <= remainder); i = (i + 1))
				{
					sum = (sum + (x[((i - 1) + xOffset)] * y[((i - 1) + yOffset)]));
				}

				if ((n < 5))
				{
					dot = sum;
					return dot;
				}

				start = (remainder + 1);
				const int step = 5;
				for (i = start; (i <= n); i = (i + step))
				{
					sum = (sum + (x[((i - 1) + xOffset)] * y[((i - 1) + yOffset)]));
					sum = (sum + (x[((i + 1) - 1 + xOffset)] * y[((i + 1) - 1 + yOffset)]));
					sum = (sum + (x[((i + 2) - 1 + xOffset)] * y[((i + 2) - 1 + yOffset)]));
					sum = (sum + (x[((i + 3) - 1 + xOffset)] * y[((i + 3) - 1 + yOffset)]));
					sum = (sum + (x[((i + 4) - 1 + xOffset)] * y[((i + 4) - 1 + yOffset)]));
				}

				dot = sum;
				return dot;
			}

			// code for increment not equal to 1.

			ix = 0;
			iy = 0;
			// A negative stride starts at the far end: for n = 3 and incx = -2, ix runs 4, 2, 0,
			// reading x backward.
			if ((incx < 0))
				ix = (((-n + 1) * incx));

			if ((incy < 0))
				iy = (((-n + 1) * incy));

			for (i = 1; i <= n; i++)
			{

				sum = sum + x[ix + xOffset] * y[iy + yOffset];
				ix = ix + incx;
				iy = iy + incy;
			}

			dot = sum;
			return dot;
		}

		/// <summary>
		/// Exchanges n strided elements of x and y through a temporary.
		/// </summary>
		public void dnw(int n, decimal[] x, int xOffset, int incx, decimal[] y, int yOffset, int incy)
		{
			int i;
			decimal temp;

			if ((x == null))
				throw new System.ArgumentNullException("x");

			if ((y == null))
				throw new System.ArgumentNullException("y");

			if (n <= 0)
				return;

			for (i = 0; (i < n); i++)
			{
				temp = x[(xOffset + (i * incx))];
				(x[(xOffset + (i * incx))]) = (y[(yOffset + (i * incy))]);
				(y[(yOffset + (i * incy))]) = temp;
			}

			return;
		}

		/// <summary>
		/// Copies n strided elements of x into y; x is unchanged.
		/// </summary>
		public void LC(int n, decimal[] x, int xOffset, int incx, decimal[] y, int yOffset, int incy)
		{
			int i;
			int remainder;
			int start;
			int step;

			if ((x == null))
				throw new System.ArgumentNullException("x");

			if ((y == null))
				throw new System.ArgumentNullException("y");

			i = 0;
			remainder = 0;
			start = 0;
			if ((n <= 0))
			{
				return;
			}

			// code for increment equal to 1.

			if ((incx == 1) && (incy == 1))
			{
				// Unit strides copy n % 7 elements singly, then blocks of seven: for n = 10,
				// elements 0..2 first, then one block covering 3..9.
				remainder = (n % 7);
				for (i = 1; (i <= remainder); i++)
				{
					(y[((i - 1) + yOffset)]) = (x[((i - 1) + xOffset)]);
				}

				if ((n < 7))
				{
					return;
				}

				start = (remainder + 1);
				step = 7;
				for (i = start; i <= n; i = i + step)
				{
					(y[((i - 1) + yOffset)]) = (x[((i - 1) + xOffset)]);
					(y[((i + 1) - 1 + yOffset)]) = (x[((i + 1) - 1 + xOffset)]);
					(y[((i + 2) - 1 + yOffset)]) = (x[((i + 2) - 1 + xOffset)]);
					(y[((i + 3) - 1 + yOffset)]) = (x[((i + 3) - 1 + xOffset)]);
					(y[((i + 4) - 1 + yOffset)]) = (x[((i + 4) - 1 + xOffset)]);
					(y[((i + 5) - 1 + yOffset)]) = (x[((i + 5) - 1 + xOffset)]);
					(y[((i + 6) - 1 + yOffset)]) = (x[((i + 6) - 1 + xOffset)]);
				}

				return;
			}

			// code for increment not equal to 1.

			for (i = 0; (i < n); i = (i + 1))
			{
				(y[(yOffset + (i * incy))]) = (x[(xOffset + (i * incx))]);
			}

			return;
		}

		/// <summary>
		/// Euclidean length without squaring raw values: scale holds the largest magnitude so far
		/// and ssq the sum of (|x_i| / scale)^2, giving scale * sqrt(ssq). Non-positive n or incx
		/// returns 0.
		/// </summary>
		public decimal KC(int n, decimal[] x, int xOffset, int incx)
		{
			int i;
			decimal absxi;
			decimal scale;
			decimal ssq;
			decimal ratio;

			if ((x == null))
				throw new System.ArgumentNullException("x");

			if (n < 1 || incx < 1)
				return 0.0m;

			if ((n == 1))
				return Math.Abs(x[xOffset]);

			// Leading zeros are skipped because with scale still 0 a zero would reach absxi /
			// scale and throw DivideByZeroException; the first nonzero then takes the branch with
			// ratio 0, making ssq 1.
			for (i = 0; ((i < n)
						&& (x[(xOffset + (i * incx))] == 0)); i = (i + 1))
			{
			}

			if ((i == n))
				return 0.0m;

			scale = 0.0m;
			ssq = 1.0m;
			for (; (i < n); i = (i + 1))
			{
				absxi = Math.Abs(x[(xOffset + (i * incx))]);
				// A new maximum rescales the earlier sum. For x = [3, 4]: after 3, scale 3 and ssq
				// 1; then ratio 0.75 gives ssq 1.5625 and result 4 * 1.25 = 5.
				if ((scale < absxi))
				{
					ratio = (scale / absxi);
					scale = absxi;
					ssq = (1 + (ssq * (ratio * ratio)));
				}
				else
				{
					ratio = (absxi / scale);
					ssq = (ssq + (ratio * ratio));
				}
			}

			return (scale * Mathematics.DecimalMath.Sqrt(ssq));
		}

		/// <summary>
		/// Sums absolute values of n strided elements; n of zero or less returns 0.
		/// </summary>
		public decimal LC(int n, decimal[] x, int xOffset, int incx)
		{
			decimal sum;

			int i;

			if ((x == null))
				throw new System.ArgumentNullException("x");

			sum = 0;
			for (i = 0; (i < n); i++)
			{
				sum = (sum + Math.Abs(x[(xOffset + (i * incx))]));
			}

			return sum;
		}

		/// <summary>
		/// Returns the 1-based position of the largest absolute value; strict &gt; keeps the first
		/// of equal maxima, so [1, -5, 5] gives 2, and all zeros or n &lt;= 0 give 1.
		/// </summary>
		public int dnx(int n, decimal[] x, int xOffset, int incx)
		{
			decimal max;
			int index;
			int i;
			decimal value;

			if ((x == null))
				throw new System.ArgumentNullException("x");

			max = 0;
			index = 0;
			for (i = 0; (i < n); i++)
			{
				value = Math.Abs(x[(xOffset + (i * incx))]);
				if ((value > max))
				{
					index = i;
					max = value;
				}
			}

			return (index + 1);
		}

		/// <summary>
		/// Builds a rotation with c * a + s * b = r and c * b - s * a = 0; a receives r and b
		/// receives z. Both inputs zero give c = 1 and s = r = z = 0.
		/// </summary>
		public void KC(ref decimal a, ref decimal b, ref decimal c, ref decimal s)
		{

			decimal absA = Math.Abs(a);
			decimal absB = Math.Abs(b);
			// r takes the sign of the input with larger magnitude, b on a tie.
			var roe = absA > absB ? a : b;

			// Dividing by |a| + |b| keeps the scaled values within [-1, 1] so their squares cannot
			// overflow. For a = 3, b = 4: scale 7, sqrt(25/49) = 5/7, r = 5, c = 0.6, s = 0.8.
			decimal scale = absA + absB;
			decimal r, aScaled, bScaled, z;

			if (scale != 0)
			{
				aScaled = a / scale;
				bScaled = b / scale;

				if (roe < 0)
					r = -scale * Mathematics.DecimalMath.Sqrt(aScaled * aScaled + bScaled * bScaled);
				else
					r = scale * Mathematics.DecimalMath.Sqrt(aScaled * aScaled + bScaled * bScaled);

				c = a / r;
				s = b / r;
				z = 1;
				// z is s when |a| > |b|, otherwise 1/c, or 1 when c is 0; for a = 3, b = 4 it is
				// 1/0.6.
				if (absA > absB)
				{
					z = s;
				}

				if (absB >= absA && c != 0)
				{
					z = 1 / c;
				}
			}
			else
			{
				c = 1;
				z = 0;
				r = 0;
				s = 0;
			}

			a = r;
			b = z;
			return;
		}

		/// <summary>
		/// x becomes c*x + s*y and y becomes c*y - s*x, both from the old values saved in xi and
		/// yi; c = 1, s = 0 skips the loop.
		/// </summary>
		public void MC(int n, decimal[] x, int xOffset, int incx, decimal[] y, int yOffset, int incy, decimal c, decimal s)
		{
			decimal xi, yi;

			int i;

			if ((x == null))
				throw new System.ArgumentNullException("x");

			if ((y == null))
				throw new System.ArgumentNullException("y");


			if ((n <= 0))
				return;

			if (c == 1 && s == 0)
				return;

			for (i = 0; (i < n); i++)
			{
				xi = (x[(xOffset + (i * incx))]);
				yi = (y[(yOffset + (i * incy))]);
				(x[(xOffset + (i * incx))]) = ((c * xi) + (s * yi));
				(y[(yOffset + (i * incy))]) = ((c * yi) - (s * xi));
			}

			return;
		}

		/// <summary>
		/// Builds H so that applying it to (x1, y1) zeroes the second component, updating d1, d2
		/// and x1 in place. param[0] is the flag: -1 stores h11, h21, h12, h22 in param[1..4]; 0
		/// means h11 = h22 = 1; 1 means h12 = 1, h21 = -1; -2 means identity.
		/// </summary>
		public void KC(ref decimal d1, ref decimal d2, ref decimal x1, decimal y1,
			decimal[] param)
		{
			// Reciprocals of GamSquared and Gam.
			const decimal rgamsq = 0.000000059604644775390625m;
			const decimal rgam = 0.000244140625m;

			decimal p2;
			decimal h22;
			decimal h11;
			decimal h21;
			decimal h12;
			int flag;

			decimal temp;
			decimal p1;
			decimal q1;
			decimal q2;
			decimal u;

			if ((param == null))
				throw new System.ArgumentNullException("param");

			h22 = 0.0m;
			h21 = 0.0m;
			h12 = 0.0m;
			h11 = 0.0m;
			if (d1 < 0)
			{
				param[0] = -1;
				param[1] = 0.0m;
				param[2] = 0.0m;
				 param[3] = 0.0m; param[4] = 0.0m;

				d1 = 0; d2 = 0; x1 = 0;

				return;
			}

			// d2 * y1 of 0 means flag -2, and only param[0] is written.
			if ((p2 = (d2 * y1)) == 0)
			{
				param[0] = -2;
				return;
			}

			p1 = (d1 * x1);
			q2 = (p2 * y1);
			q1 = (p1 * x1);
			// |q1| > |q2| makes x1 and p1 nonzero for the divisions, and u = 1 + q2/q1.
			if ((Math.Abs(q1) > Math.Abs(q2)))
			{
				h21 = -y1 / x1;
				h12 = p2 / p1;
				u = 1 - h12 * h21;
				if ((u <= 0))
				{
					param[0] = -1;
					param[1] = 0.0m; param[2] = 0.0m; param[3] = 0.0m; param[4] = 0.0m;
					d1 = 0; d2 = 0; x1 = 0;

					return;
				}

				flag = 0;
				d1 = (d1 / u);
				d2 = (d2 / u);
				x1 = (x1 * u);
			}
			else
			{
				// Here y1 and p2 are nonzero; with q2 positive u = 1 + q1/q2 is at least 1, and d1
				// and d2 swap roles.
				if ((q2 < 0))
				{
					param[0] = -1;
					param[1] = 0.0m; param[2] = 0.0m; param[3] = 0.0m; param[4] = 0.0m;

					d1 = 0; d2 = 0; x1 = 0;

					return;
				}

				flag = 1;
				h11 = (p1 / p2);
				h22 = (x1 / y1);
				u = (1 + (h11 * h22));
				temp = (d2 / u);
				d2 = (d1 / u);
				d1 = temp;
				x1 = (y1 * u);
			}
			// Multiplying d1 by GamSquared and x1, h11, h12 by rgam leaves d1 * x1^2 unchanged;
			// zero d1 is skipped since no factor moves it.
			if ((d1 <= rgamsq))
			{
				if ((d1 != 0))
				{
					// Once scaled, the implicit unit entries of flag 0 or 1 no longer hold, so
					// they are written out and the flag becomes -1.
					if ((flag == 0))
					{
						h11 = 1;
						h22 = 1;
						flag = -1;
					}
					else if (flag > 0)
					{
						h21 = -1;
						h12 = 1;
						flag = -1;
					}

					do
					{
						d1 = (d1 * GamSquared);
						x1 = (x1 * rgam);
						h11 = (h11 * rgam);
						h12 = (h12 * rgam);
					} while (d1 <= rgamsq);
				}
			}
			else if ((d1 >= GamSquared))
			{
				if ((flag == 0))
				{
					h11 = 1;
					h22 = 1;
					flag = -1;
				}
				else if (flag > 0)
				{
					h21 = -1;
					h12 = 1;
					flag = -1;
				}

				do
				{
					d1 = (d1 * rgamsq);
					x1 = (x1 * Gam);
					h11 = (h11 * Gam);
					h12 = (h12 * Gam);
				} while (d1 >= GamSquared);
			}

			// d2 is rescaled on its magnitude through the second row h21, h22; its sign picks
			// which bound ends the loop.
			if ((temp = Math.Abs(d2)) <= rgamsq)
			{
				if ((d2 != 0))
				{
					if ((flag == 0))
					{
						h11 = 1;
						h22 = 1;
						flag = -1;
					}
					else if (flag > 0)
					{
						h21 = -1;
						h12 = 1;
						flag = -1;
					}

					if (d2 > 0)
					{
						do
						{
							d2 = (d2 * GamSquared);
							h21 = (h21 * rgam);
							h22 = (h22 * rgam);
						} while (d2 <= rgamsq);
					}
					else
					{
						do
						{
							d2 = (d2 * GamSquared);
							h21 = (h21 * rgam);
							h22 = (h22 * rgam);
						} while (d2 >= -rgamsq);
					}
				}
			}
			else if (temp >= GamSquared)
			{
				if ((flag == 0))
				{
					h11 = 1;
					h22 = 1;
					flag = -1;
				}
				else if (flag > 0)
				{
					h21 = -1;
					h12 = 1;
					flag = -1;
				}

				if (d2 > 0)
				{
					do
					{
						d2 = (d2 * rgamsq);
						h21 = (h21 * Gam);
						h22 = (h22 * Gam);
					} while (d2 >= GamSquared);
				}
				else
				{
					do
					{
						d2 = (d2 * rgamsq);
						h21 = (h21 * Gam);
						h22 = (h22 * Gam);
					} while (d2 <= -GamSquared);
				}
			}

			// Only the entries the flag uses are written; the rest of param keeps prior values.
			param[0] = flag;

			if ((flag < 0))
			{
				param[1] = h11;
				param[2] = h21;
				param[3] = h12;
				 param[4] = h22;
			}
			else if (flag == 0)
			{
				param[2] = h21;
				 param[3] = h12;
			}
			else
			{
				param[1] = h11;
				 param[4] = h22;
			}
		}

		/// <summary>
		/// Applies the H that the builder stored in param to paired elements, reading only the
		/// entries its flag uses; flag -2 or n &lt;= 0 leaves both vectors unchanged.
		/// </summary>
		public void KC(int n, decimal[] x, int xOffset, int incx, decimal[] y, int yOffset, int incy, decimal[] param)
		{
			decimal h11;
			decimal h12;
			decimal h21;
			decimal h22;
			decimal w;
			decimal z;

			int i;

			if ((x == null))
				throw new System.ArgumentNullException("x");

			if ((y == null))
				throw new System.ArgumentNullException("y");

			if ((param == null))
				throw new System.ArgumentNullException("param");

			if ((n <= 0 || param[0] == -2))
				return;

			if (param[0] == -1)
			{
				h11 = param[1];
				h21 = param[2];
				h12 = param[3];
				h22 = param[4];
				for (i = 0; (i < n); i = (i + 1))
				{
					w = (x[(xOffset + (i * incx))]);
					z = (y[(yOffset + (i * incy))]);
					(x[(xOffset + (i * incx))]) = ((w * h11) + (z * h12));
					(y[(yOffset + (i * incy))]) = ((w * h21) + (z * h22));
				}

				return;
			}

			if ((param[0] == 0))
			{
				h21 = param[2];
				h12 = param[3];
				for (i = 0; (i < n); i = (i + 1))
				{
					w = (x[(xOffset + (i * incx))]);
					z = (y[(yOffset + (i * incy))]);
					(x[(xOffset + (i * incx))]) = (w + (z * h12));
					(y[(yOffset + (i * incy))]) = ((w * h21) + z);
				}

				return;
			}

			if ((param[0] == 1))
			{
				h11 = param[1];
				h22 = param[4];
				for (i = 0; (i < n); i = (i + 1))
				{
					w = (x[(xOffset + (i * incx))]);
					z = (y[(yOffset + (i * incy))]);
					(x[(xOffset + (i * incx))]) = ((w * h11) + z);
					(y[(yOffset + (i * incy))]) = ((h22 * z) - w);
				}
			}
		}


		#endregion
	}
}
