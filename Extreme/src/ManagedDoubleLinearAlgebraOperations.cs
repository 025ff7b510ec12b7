/*
 * Provides managed double-precision versions of the vector, matrix-vector and matrix-matrix
 * operations that ManagedLinearAlgebraOperations declares, as overrides backed by private helpers.
 * Many public methods only dispatch: they branch on stride (a unit-stride slice becomes an Array1D
 * view), on triangle, transpose and diagonal flags, and on special alpha values. They then loop
 * over columns and pass index ranges to ArrayKernels, GeneralMatrixVectorKernels and
 * LapackRoutines. Results are written in place into the x, y, b or c arguments, so each loop runs
 * in the order that keeps the values it still needs unchanged. Band variants use a compact layout
 * in which a column's diagonal sits at a fixed band row, and no state is kept besides the scaling
 * constants.
 */
using System;
using Extreme.Collections;
using Extreme.Mathematics;

namespace Extreme
{
	/// <summary>
	/// Conjugate transposition is always sent down the same path as TransposeOperation.None,
	/// because conjugating a real double leaves it unchanged.
	/// </summary>
	internal class ManagedDoubleLinearAlgebraOperations : Mathematics.LinearAlgebra.Implementation.ManagedLinearAlgebraOperations
	{
		/// <summary>
		/// These constants set the range that d1 and |d2| must stay in inside
		/// CreateModifiedGivensRotation. A value at or below InverseScaleFactorSquared, or at or
		/// above ScaleFactorSquared, is multiplied or divided by ScaleFactorSquared. At the same
		/// time the matching row of H, and x1 for d1, is divided or multiplied by ScaleFactor, so
		/// d1·x1² keeps its value.
		/// </summary>
		private const double ScaleFactor = 4096.0;

		private const double ScaleFactorSquared = 16777216.0;

		/// <summary>
		/// The inverses are written as quotients of the constants above, so each is evaluated at
		/// compile time from the same base and stays paired with it.
		/// </summary>
		private const double InverseScaleFactor = 1.0 / ScaleFactor;

		private const double InverseScaleFactorSquared = 1.0 / ScaleFactorSquared;

		/// <summary>
		/// Passes false to the base constructor and sets up nothing else; the class has only
		/// constant fields.
		/// </summary>
		public ManagedDoubleLinearAlgebraOperations()
			: base(false)
		{ }
		#region Level 1 (Classic BLAS1) operations

		#region In-place binary operations

		/// <summary>
		/// Only the stride picks the kernel: a unit-stride slice is viewed as an Array1D through
		/// AsArray1D, and any other stride goes to the ArraySlice overload. Both receive the same n
		/// and alpha, and alpha values of 0 or 1 get no special handling here.
		/// </summary>
		public override void MultiplyInPlace(int n, double alpha, ArraySlice<double> x)
		{
			if (x.Stride == 1)
			{				
					ArrayKernels.O(n, alpha, x.AsArray1D());
			
			}
			else
			{
				ArrayKernels.O(n, alpha, x);
			}
		}

		/// <summary>
		/// Chooses one of eight ArrayKernels calls from three tests: whether x has unit stride,
		/// whether y has unit stride, and whether alpha is 1. Unit-stride slices are passed as
		/// Array1D views, and every call lists y before x.
		/// </summary>
		public override void MultiplyAndAddInPlace( int n, double alpha, ArraySlice<double> x, ArraySlice<double> y)
		{
            
			// With alpha zero the method returns before touching y, so y stays exactly as passed,
			// including any NaN or infinite entries, and x is never read.
			if (alpha == 0)
				return;

			if (x.Stride == 1)
			{
				Array1D<double> xArray = x.AsArray1D();
				if (y.Stride == 1)
				{
					Array1D<double> yArray = y.AsArray1D();
					// alpha == 1 selects an overload that takes no scale factor, so no
					// multiplication by one is passed along.
					if (alpha == 1)
					{
						ArrayKernels.Z(n, yArray, xArray);
					}
					else
					{
						ArrayKernels.O(n, yArray, alpha, xArray);
					}
				}
				else
				{
					if (alpha == 1)
					{
						ArrayKernels.dpa(n, y, xArray);
					}
					else
					{
						ArrayKernels.O(n, y, alpha, xArray);
					}
				}
			}
			else
			{
				if (y.Stride == 1)
				{
					Array1D<double> yArray = y.AsArray1D();
					if (alpha == 1)
					{
						ArrayKernels.dpb(n, yArray, x);
					}
					else
					{
						ArrayKernels.V(n, yArray, alpha, x);
					}
				}
				else
				{
					if (alpha == 1)
					{
						ArrayKernels.AB(n, y, x);
					}
					else
					{
						ArrayKernels.V(n, y, alpha, x);
					}
				}
			}
		}

        /// <summary>
        /// Uses the same four-way stride dispatch as MultiplyAndAddInPlace and returns the kernel's
        /// value directly.
        /// </summary>
        public override double DotProduct(int n, ArraySlice<double> x, ArraySlice<double> y)
		{
			if (x.Stride == 1)
			{
				Array1D<double> xArray = x.AsArray1D();
				if (y.Stride == 1)
				{
					Array1D<double> yArray = y.AsArray1D();
					return ArrayKernels.O(n, xArray, yArray);
				}
				else
				{
					// Here the strided y is passed ahead of the unit-stride x, the reverse of the
					// argument order in the other mixed case.
					return ArrayKernels.O(n, y, xArray);
				}
			}
			else
			{
				if (y.Stride == 1)
				{
					Array1D<double> yArray = y.AsArray1D();
					return ArrayKernels.O(n, x, yArray);
				}
				else
				{
					return ArrayKernels.V(n, x, y);
				}
			}
		}
		#endregion

		#region Out-of-place binary operations

		/// <summary>
		/// Exchanges n entries of x and y directly on the backing Values arrays, starting at each
		/// slice's Offset and stepping by its Stride; no kernel is called.
		/// </summary>
		public override void Swap(int n, ArraySlice<double> x, ArraySlice<double> y)
		{
			double[] xValues = x.Values;
			double[] yValues = y.Values;
            double xValue, yValue;
            if (x.Stride == 1 && y.Stride == 1)
            {
                // The counter i runs up from -n to 0, and both base indices are biased by n, so
                // xIndex + i covers Offset through Offset + n - 1 and the loop test is a
                // comparison with zero. Example: n = 3 and x.Offset = 2 give xIndex = 5 and touch
                // indices 2, 3 and 4. With n = 0 the body never runs.
                int i = (-n);
                int xIndex = x.Offset - i;
                int yIndex = y.Offset - i;
                while (i != 0)
                {
                    xValue = xValues[xIndex + i];
                    yValue = yValues[yIndex + i];
                    xValues[xIndex + i] = yValue;
                    yValues[yIndex + i] = xValue;
                    ++i;
                }
            }
            else
            {
                // The strided loop ends when yIndex reaches y.Offset + n·y.Stride, so only y's
                // position controls termination and x moves in step with it. Example: y.Offset =
                // 1, stride 3 and n = 2 give yLimit = 7 and visit y indices 1 and 4.
                int yStride = y.Stride;
                int yLimit = y.Offset + n * yStride;
                int xIndex = x.Offset;
                int xStride = x.Stride;
                int yIndex = y.Offset;
                while (yIndex != yLimit)
                {
                    xValue = xValues[xIndex];
                    yValue = yValues[yIndex];
                    xValues[xIndex] = yValue;
                    yValues[yIndex] = xValue;
                    xIndex += xStride;
                    yIndex += yStride;
                }
            }
		}

		/// <summary>
		/// Uses the same four-way stride dispatch as DotProduct, but with the generic
		/// O&lt;double&gt; and V&lt;double&gt; overloads and the type argument written out; x
		/// always comes before y in the call.
		/// </summary>
		public override void Copy(int n, ArraySlice<double> x, ArraySlice<double> y)
		{
			if (x.Stride == 1)
			{
				Array1D<double> xArray = x.AsArray1D();
				if (y.Stride == 1)
				{
					Array1D<double> yArray = y.AsArray1D();
					ArrayKernels.O<double>(n, xArray, yArray);
				}
				else
				{
					ArrayKernels.V<double>(n, xArray, y);
				}
			}
			else
			{
				if (y.Stride == 1)
				{
					Array1D<double> yArray = y.AsArray1D();
					ArrayKernels.O<double>(n, x, yArray);
				}
				else
				{
					ArrayKernels.V<double>(n, x, y);
				}
			}
		}

		#endregion

		#region Reduction operations (norms etc.)

		/// <summary>
		/// Splits on n. Below 1 the result is 0 and x is not read, for n = 1 it is |x[0]|, and only
		/// longer vectors go through LapackRoutines.V.
		/// </summary>
		public override double TwoNorm(int n, ArraySlice<double> x)
		{
			double result = 0;
            double xnorm = 0;
            double scale = 0, ssq = 0;
            if (n < 1)
                xnorm = 0;
            else if (n == 1)
                xnorm = Math.Abs(x[0]);
            else
            {
                // scale starts at 1 and ssq at 0. Both are passed to LapackRoutines.V by
                // reference, and the norm is then formed as scale·√ssq from the values that come
                // back.
                scale = 1.0;
                ssq = 0.0;
                LapackRoutines.V(n, x, ref scale, ref ssq);
                xnorm = scale * Math.Sqrt(ssq);
            }

			result = xnorm;
			return result;
		}
		/// <summary>
		/// Sums |x[i]| for i from 0 to n - 1 through the slice indexer, so ArraySlice handles any
		/// stride, and n ≤ 0 yields 0. Example: (1, -2, 3) gives 6. There is no scaling, so a sum
		/// beyond double.MaxValue becomes infinity, and a NaN entry makes the result NaN.
		/// </summary>
		public override double OneNorm(int n, ArraySlice<double> x)
		{
			double sum = 0.0;
		    for (int i = 0; i < n; ++i)
		    {
		        sum += Math.Abs(x[i]);
		    }

		    return sum;
		}

		/// <summary>
		/// Returns the zero-based position, counted in slice elements rather than backing-array
		/// indices, of the first entry with the largest absolute value.
		/// </summary>
		public override int AbsoluteMaxIndex(int n, ArraySlice<double> x)
		{
			// maxval starts at 0 and the comparison is strict, which has several effects. Ties
			// keep the earlier index, an all-zero vector or n ≤ 0 returns 0, and NaN entries are
			// never chosen because comparisons with NaN are false. Example: (3, -5, 5) returns 1.
			double maxval = 0;
			int idx = 0;

			double[] xValues = x.Values;
			int xIndex = x.Offset;
			// The two loops differ only in how the array index advances: Offset + i for unit
			// stride, or a running index increased by Stride otherwise. In both cases i is the
			// position that is returned.
			if (x.Stride == 1)
			{
                for (int i=0; i<n; i++)
				{
					double absval = Math.Abs(xValues[xIndex+i]);
					if (absval > maxval)
					{
						idx = i;
						maxval = absval;
					}
				}
			}
			else
			{
                int xIndex1 = xIndex;
                int xStride = x.Stride;
                for (int i=0; i<n; i++)
				{
					double absval = Math.Abs(xValues[xIndex1]);
					if (absval > maxval)
					{
						idx = i;
						maxval = absval;
					}
					xIndex1 += xStride;
				}
			}

			return idx;
		}
		#endregion

		#endregion

		#region VectorRotating
		/// <summary>
		/// Constructs a Givens plane rotation. Given a and b, computes c and s such that
		/// [ c s] [ a ] = [ r ] and c*c + s*s = 1, scaling by |a| + |b| to prevent over/underflow.
		/// On return, a holds r and b holds the reconstruction value z.
		/// </summary>
		public override void CreateGivensRotation(ref double a, ref double b, ref double c, ref double s)
		{
            double r;
            double z;
			double aa = Math.Abs(a);
            double ab = Math.Abs(b);
			// sgn takes the sign of whichever input is larger in magnitude, with b winning ties,
			// and r is given that sign. Example: a = 3, b = -4 give sgn = -4, r = -5, c = -0.6 and
			// s = 0.8.
			double sgn = (aa > ab) ? a : b;
            double maxab = aa + ab;
            if (maxab != 0.0)
			{
				// w and v are a and b divided by |a| + |b|, so both lie in [-1, 1] and w² + v²
				// cannot overflow; multiplying the root by maxab restores the magnitude. Example:
				// a = 3, b = 4 give maxab = 7, r = 7·√(25/49) = 5, c = 0.6 and s = 0.8.
				double w = a / maxab;
				double v = b / maxab;
				r = maxab * Math.Sqrt(w*w + v*v);
				if (sgn < 0) 
					r = -r;
				c = a / r;
				s = b / r;
				// z packs c and s into one number. It is s when |a| > |b|, 1/c when |b| ≥ |a| and
				// c ≠ 0, and it stays 1 when c is 0, as for a = 0, b = 5, which give c = 0 and s =
				// 1. With a = 3, b = 4 the result is z = 1/0.6 ≈ 1.667; with a = 4, b = 3 it is z
				// = s = 0.6.
				z = 1.0;
				if (aa > ab) 
					z = s;
				if ((ab >= aa) && (c != 0)) 
					z = 1.0 / c;
				
			}
			else
			{
				// When both inputs are zero the result is the identity rotation c = 1, s = 0, with
				// r and z set to 0, which avoids the 0/0 the scaled path would produce.
				c = 1.0;
				r = s = z = 0;
			}

            // The ref parameters double as outputs, so a and b are overwritten with r and z only
            // after c and s have been computed from their input values.
            a = r;
            b = z;
		}

		/// <summary>
		/// Applies (x, y) → (c·x + s·y, c·y − s·x) to n pairs directly on the backing arrays, using
		/// the same two index schemes as Swap.
		/// </summary>
		public override void Rotate(int n, ArraySlice<double> x, ArraySlice<double> y, double c, double s)
		{
			double[] xValues = x.Values;
			double[] yValues = y.Values;
			double xValue, yValue;
			if (x.Stride == 1 && y.Stride == 1)
			{
				int i = (-n);
				int xIndex = x.Offset - i;
				int yIndex = y.Offset - i;
				while (i != 0)
				{
					// Both old values are copied into locals before either array is written, so
					// the y update uses the original x value and not the one just stored.
					xValue = xValues[xIndex + i];
					yValue = yValues[yIndex + i];
					xValues[xIndex + i] = c * xValue + s * yValue;
					yValues[yIndex + i] = c * yValue - s * xValue;
					++i;
				}
			}
			else
			{
				int yStride = y.Stride;
				int yLimit = y.Offset + n * yStride;
				int xIndex = x.Offset;
				int xStride = x.Stride;
				int yIndex = y.Offset;
				while (yIndex != yLimit)
				{
					xValue = xValues[xIndex];
					yValue = yValues[yIndex];
					xValues[xIndex] = c * xValue + s * yValue;
					yValues[yIndex] = c * yValue - s * xValue;
					xIndex += xStride;
					yIndex += yStride;
				}
			}
		}

		/// <summary>
		/// Constructs a modified Givens plane rotation.
		/// </summary>
		public override void CreateModifiedGivensRotation(ref double d1, ref double d2, ref double x1, double y1, double[] param)
		{
            // Every H entry starts at 0, and only those a branch sets are stored. param[0] records
            // the layout of param[1..4]: -2 means H is the identity; -1 means all four entries are
            // stored. Flag 0 means h11 = h22 = 1 with h21 and h12 stored, and flag 1 means h21 =
            // -1, h12 = 1 with h11 and h22 stored.
            double h12 = 0, h22 = 0, h11 = 0, h21 = 0;
			double p2 = 0;

			// A negative d1 takes the zeroing branch: flag -1, all four H entries 0, and d1, d2
			// and x1 reset to 0. Nothing after this block runs in that case.
			if (d1 < 0)
			{
				// GO ZERO-H-D-AND-X1
				param[0] = -1;  param[1] = param[2] = param[3] = param[4] = 0;
				d2 = x1 = d1 = 0;
				
			}	
		 	else
			{
				// CASE-D1-NONNEGATIVE

				if ((p2 = d2*y1) == 0)
				{
					// p2 = d2·y1 is zero when either factor is zero; then the method returns flag
					// -2 and leaves d1, d2, x1 and param[1..4] untouched.
					param[0] = -2;
					return;
				}

				// p1 and q1 are d1·x1 and d1·x1²; p2 and q2 are d2·y1 and d2·y1². Comparing |q1|
				// with |q2| decides whether x1 or y1 is the pivot. In the x1 branch, h12·h21
				// equals -q2/q1, which has magnitude below 1.
				double p1 = d1*x1;
				double q2 = p2*y1;
				double q1 = p1*x1;
				int flag;
				if (Math.Abs(q1) > Math.Abs(q2))
				{

					h21 = -y1/x1;
					h12 = p2/p1;

					double u = 1 - h12*h21;
					// u equals 1 + q2/q1. The code treats u ≤ 0 like the negative-d1 case, zeroing
					// H, d1, d2 and x1 under flag -1.
					if (u <= 0.0)
					{
						param[0] = -1;  param[1] = param[2] = param[3] = param[4] = 0.0;
						d2 = x1 = d1 = 0;
						return;
					}
					else
					{
						// Both d values are divided by u and x1 is multiplied by u. Example: d1 =
						// d2 = 1, x1 = 2, y1 = 1 give h21 = -0.5, h12 = 0.5, u = 1.25, d1 = d2 =
						// 0.8 and x1 = 2.5; applying H to (2, 1) gives (2.5, 0).
						flag = 0;
						d1 /= u;
						d2 /= u;
						x1 *= u;
					}
						
				}
				else
				{
					// GO-ZERO-H-D-AND-X1

					if (q2 < 0)
					{
						// On this path y1 is nonzero, so q2 = d2·y1² is negative only when d2 is.
						// That case zeroes everything under flag -1, as above.
						param[0] = -1;  param[1] = param[2] = param[3] = param[4] = 0;
						d2 = x1 = d1 = 0;
						return;
					}

					// CASE-H2-NONNEGATIVE
					flag = 1;
					// Here y1 is the pivot: h11 = p1/p2 and h22 = x1/y1, and h11·h22 = q1/q2 is
					// not negative, so u is at least 1 and no sign test is needed. The d values
					// swap places, each divided by u. Example: d1 = d2 = 1, x1 = 1, y1 = 2 give
					// h11 = h22 = 0.5, u = 1.25, d1 = d2 = 0.8 and x1 = 2.5; H maps (1, 2) to
					// (2.5, 0).
					h11 = p1 / p2;
					h22 = x1 / y1;

					double u = 1 + h11*h22;
					double temp = d2/u;
					d2 = d1/u;
					d1 = temp;
					x1 = y1*u;
				}

				// RESIZE-D1

				if (d1 <= InverseScaleFactorSquared)
				{
					// Only a nonzero small d1 is rescaled; a d1 of 0 is left alone, because no
					// power of the factor would lift it.
					if (d1 != 0)
					{
						// Before scaling, a flag-0 or flag-1 H is turned into an explicit flag -1
						// matrix by filling in its implicit entries. The scaling changes h11 and
						// h12, and under those flags one of them is the fixed value 1.
						if (flag == 0)
						{
							h11 = h22 = 1.0;
							flag = -1;
						}
						else if (flag > 0)
						{
							h21 = -1.0;
							h12 = 1.0;
							flag = -1;
						}

						// Each pass multiplies d1 by ScaleFactorSquared and divides x1, h11 and
						// h12 by ScaleFactor, so d1·x1² is unchanged and row 1 of H follows x1.
						// Because d1 is positive here, the loop ends once d1 exceeds
						// InverseScaleFactorSquared.
						do
						{
							d1 *= ScaleFactorSquared;
							x1 *= InverseScaleFactor;
							h11 *= InverseScaleFactor;
							h12 *= InverseScaleFactor;
						}
						while (d1 <= InverseScaleFactorSquared);
					}
				}
				else if (d1 >= ScaleFactorSquared)
				{
					// This is the mirror case for a large d1: H is made explicit the same way,
					// then d1 is divided while x1, h11 and h12 are multiplied until d1 drops below
					// ScaleFactorSquared.
					if (flag == 0)
					{
						h22 = 1;
						h11 = 1;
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
						d1 *= InverseScaleFactorSquared;
						x1 *= ScaleFactor;
						h11 *= ScaleFactor;
						h12 *= ScaleFactor;
					}
					while (d1 >= ScaleFactorSquared);
				}

				// RESIZE-D2

				double p = Math.Abs(d2);
				// d2 may be negative here, so its size is judged by |d2|, and the loops below keep
				// its sign. A small positive d2 stops once it is above InverseScaleFactorSquared,
				// and a small negative one once it is below the negative of that value.
				if (p <= InverseScaleFactorSquared)
				{
					if (d2 != 0)
					{
						// H is made explicit the same way as for d1. This does nothing when the d1
						// step has already set the flag to -1, since -1 fails both tests.
						if (flag == 0)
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
								// Only row 2 of H (h21 and h22) moves with d2; y1 is an input by
								// value and is not rescaled.
								d2 *= ScaleFactorSquared;
								h21 *= InverseScaleFactor;
								h22 *= InverseScaleFactor;
							}
							while (d2 <= InverseScaleFactorSquared);

						}
						else
						{
							// RESIZE-NEGATIVE-D2

							do  
							{
								d2 *= ScaleFactorSquared;
								h21 *= InverseScaleFactor;
								h22 *= InverseScaleFactor;
							}
							while (d2 >= -InverseScaleFactorSquared);

						}
					}
				}
				else if (p >= ScaleFactorSquared)
				{

					if (flag == 0)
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

					// A large d2 is divided by ScaleFactorSquared while h21 and h22 are multiplied
					// by ScaleFactor, until |d2| falls below ScaleFactorSquared; the sign decides
					// which comparison ends the loop.
					if (d2 > 0)
					{
						// RESIZE-POSITIVE-D2

						do  
						{
							d2 *= InverseScaleFactorSquared;
							h21 *= ScaleFactor;
							h22 *= ScaleFactor;
						}
						while (d2 >= ScaleFactorSquared);

					}
					else
					{
						// RESIZE-NEGATIVE-D2

						do  
						{
							d2 *= InverseScaleFactorSquared;
							h21 *= ScaleFactor;
							h22 *= ScaleFactor;
						}
						while (d2 <= -ScaleFactorSquared);

					}
				}

				// SET-STORAGE-D-D-AND-X1

				param[0] = flag;
				// What is stored depends on the flag. Flag -1 writes all four entries in the order
				// h11, h21, h12, h22; flag 0 writes only param[2] and param[3]; flag 1 writes only
				// param[1] and param[4]. Slots that are not written keep the caller's values, and
				// ApplyModifiedGivensRotation does not read them under that flag.
				if (flag < 0)
				{
					param[1] = h11;
					param[2] = h21;
					param[3] = h12;
					param[4] = h22;
				} 
				else 
				{
					if (flag == 0)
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
			}
		}

		/// <summary>
		/// Apply the modified Given's rotation.
		/// </summary>
		public override void ApplyModifiedGivensRotation(int n, ArraySlice<double> x, ArraySlice<double> y, double[] param)
		{
			// Nothing is done for n ≤ 0 or for flag -2, the identity case.
			if (n <= 0) return;
			if (param[0] == -2) return;

			// Each branch reads only the param slots that CreateModifiedGivensRotation writes for
			// its flag and fills in the implicit entries as constants. Flag 0 puts 1 on the
			// diagonal, and flag 1 uses h12 = 1 and h21 = -1, which appears as the -w term.
			// Entries go through the slice indexer, so any stride works. Any flag other than -2,
			// -1, 0 or 1 leaves x and y unchanged.
			if (param[0] == -1.0)
			{
				double h11 = param[1], h21 = param[2], h12 = param[3], h22 = param[4];

				for (int k = 0; k < n; ++k)
				{
					// w and z hold both inputs before anything is written, so the new y[k] uses
					// the original x[k].
					double w = x[k], z = y[k];
					x[k] = w*h11 + z*h12;
					y[k] = w*h21 + z*h22;
				}

				return;
			}

			if (param[0] == 0.0)
			{
				
				double h21 = param[2], h12 = param[3];
				for (int k = 0; k < n; ++k)
				{
					double w = x[k], z = y[k];
					x[k] = w + z*h12;
					y[k] = w*h21 + z;
				}

				return;
			}
			else if (param[0] == 1.0)
			{
				double h11 = param[1], h22 = param[4];
				for (int k = 0; k < n; ++k)
				{
					double w = x[k], z = y[k];
					x[k] = w*h11 + z;
					y[k] = h22*z - w;
				}

				return;
			}
		}
		#endregion

		#region Level 2 (BLAS2) operations
		/// <summary>
		/// For no transpose y has m entries; otherwise it has n. With alpha = 0 only beta and y are
		/// passed to ArrayKernels.O, so a and x are not read. With alpha = 1 a
		/// GeneralMatrixVectorKernels overload without alpha is used. The transposed kernels
		/// receive the same (m, n), the stored shape of a, as the plain ones.
		/// </summary>
		public override void MultiplyAndAddInPlace(TransposeOperation transA, int m, int n, double alpha, Array2D<double> a, ArraySlice<double> x, double beta, ArraySlice<double> y)
		{
			if (transA == TransposeOperation.None || transA == TransposeOperation.Conjugate)
			{
				if (alpha == 0)
					ArrayKernels.O(m, beta, y);
				else if (alpha == 1)
				{
					GeneralMatrixVectorKernels.MultiplyAndAddInPlace(m, n, a, x, beta, y);
				}
				else
				{
					GeneralMatrixVectorKernels.MultiplyAndAddInPlace(m, n, alpha, a, x, beta, y);
				}
			}
			else
			{
				if (alpha == 0)
					ArrayKernels.O(n, beta, y);
				else if (alpha == 1)
				{
					GeneralMatrixVectorKernels.TransposeMultiplyAndAddInPlace(m, n, a, x, beta, y);
				}
				else
				{
					GeneralMatrixVectorKernels.TransposeMultiplyAndAddInPlace(m, n, alpha, a, x, beta, y);
				}
			}
		}

		/// <summary>
		/// Maps the eight combinations of triangle, transposition and unit or non-unit diagonal
		/// onto the private helpers below. The unit variants are never handed the diagonal of a.
		/// </summary>
		public override void TriangularMultiplyInPlace(MatrixTriangle storageTriangle, TransposeOperation transA, MatrixDiagonal diag, int n, Array2D<double> a, ArraySlice<double> x)
		{
			
			if (storageTriangle == MatrixTriangle.Upper)
			{
				if (transA == TransposeOperation.None || transA == TransposeOperation.Conjugate)
				{
					if (diag == MatrixDiagonal.NonUnitDiagonal)
						UpperMultiply(n, a, x);
					else
						UpperUnitMultiply(n, a, x);
				}
				else
				{
					if (diag == MatrixDiagonal.NonUnitDiagonal)
						UpperTransposeMultiply(n, a, x);
					else
						UpperTransposeUnitMultiply(n, a, x);
				}
			}
			else
			{
				if (transA == TransposeOperation.None || transA == TransposeOperation.Conjugate)
				{
					if (diag == MatrixDiagonal.NonUnitDiagonal)
						LowerMultiply(n, a, x);
					else
						LowerUnitMultiply(n, a, x);
				}
				else
				{
					if (diag == MatrixDiagonal.NonUnitDiagonal)
						LowerTransposeMultiply(n, a, x);
					else
						LowerTransposeUnitMultiply(n, a, x);
				}
			}
		}

		/// <summary>
		/// i runs upward. Step i passes ArrayKernels.O the first i entries of x and of column i
		/// together with x[i], and only then scales x[i] by a[i, i]. So x[i] is still its input
		/// value when it is passed, and entries after i have not yet been touched. For N = 1 the
		/// kernel gets a count of 0 and only x[0]·a[0, 0] is formed.
		/// </summary>
		private static void UpperMultiply(int N, Array2D<double> a, ArraySlice<double> x)
		{
			
			if (x.Stride == 1)
			{
				Array1D<double> xArray = new Array1D<double>(x.Values, x.Offset);
				for (int i = 0; i < N; ++i)
				{
					Array1D<double> aArray = a.Column(i);
					ArrayKernels.O(i, xArray, xArray[i], aArray);
					xArray[i] = xArray[i] * aArray[i];
				}
			}
			else
			{
				for (int i = 0; i < N; ++i)
				{
					Array1D<double> aArray = a.Column(i);
					ArrayKernels.O(i, x, x[i], aArray);
					x[i] = x[i] * aArray[i];
				}
			}
		}

		/// <summary>
		/// Same as UpperMultiply but with no diagonal scaling, so i starts at 1: step 0 would pass
		/// a count of 0 and leave x[0] unchanged.
		/// </summary>
		private static void UpperUnitMultiply(int N, Array2D<double> a, ArraySlice<double> x)
		{
			
			if (x.Stride == 1)
			{
				Array1D<double> xArray = new Array1D<double>(x.Values, x.Offset);
				for (int i = 1; i < N; ++i)
					ArrayKernels.O(i, xArray, xArray[i], a.Column(i));
			}
			else
			{
				for (int i = 1; i < N; ++i)
					ArrayKernels.O(i, x, x[i], a.Column(i));
			}
		}

		/// <summary>
		/// Descending order: x[N-i] becomes the dot product of column N-i with x[0..N-i], and those
		/// lower-indexed entries are still original. The count N - i + 1 includes the diagonal.
		/// </summary>
		private static void UpperTransposeMultiply(int N, Array2D<double> a, ArraySlice<double> x)
		{
			
			if (x.Stride == 1)
			{
				Array1D<double> xArray = new Array1D<double>(x.Values, x.Offset);
				// Example N = 3: i = 1 writes x[2] from 3 entries, i = 2 writes x[1] from 2
				// entries, and i = 3 writes x[0] from 1 entry. Each write comes after every read
				// of the entries it uses.
				for (int i = 1; i <= N; ++i)
					xArray[N-i] = ArrayKernels.O(N - i + 1, xArray, a.Column(N-i));
			}
			else
			{
				for (int i = 1; i <= N; ++i) 
					x[N-i] = ArrayKernels.O(N - i + 1, x, a.Column(N-i));
			}
		}

		/// <summary>
		/// The count N - i excludes the diagonal, and x[N-i] adds itself for the unit diagonal. The
		/// first entry, x[0], needs no change, so i stops at N - 1.
		/// </summary>
		private static void UpperTransposeUnitMultiply(int N, Array2D<double> a, ArraySlice<double> x)
		{
			
			if (x.Stride == 1)
			{
				Array1D<double> xArray = new Array1D<double>(x.Values, x.Offset);
                // Example N = 3: i = 1 updates x[2] from x[0..1], and i = 2 updates x[1] from
                // x[0]; x[0] is never changed.
                for (int i = 1; i < N; ++i)
                    xArray[N - i] = xArray[N - i] + ArrayKernels.O(N - i, xArray, a.Column(N - i));
			}
			else
			{
				for (int i = 1; i < N; ++i) x[N-i] = x[N-i] + ArrayKernels.O(N - i, x, a.Column(N-i));
			}
		}

		/// <summary>
		/// Columns are visited from last to first, c = N - i. Step c passes the i - 1 entries below
		/// the diagonal (x and column c from row c + 1) with the scalar x[c], then scales x[c] by
		/// a[c, c]. x[c] is still its input value at that point, because earlier steps received
		/// only rows below their own, larger column index. Example N = 3: c = 2 has count 0, c = 1
		/// count 1 and c = 0 count 2.
		/// </summary>
		private static void LowerMultiply(int N, Array2D<double> a, ArraySlice<double> x)
		{
			
			if (x.Stride == 1)
			{
				Array1D<double> xArray = new Array1D<double>(x.Values, x.Offset);
				for (int i = 1; i <= N; ++i)
				{
					int c = (N-i);
					Array1D<double> b = a.Column(c);
					ArrayKernels.O(i-1, xArray.From(c+1), xArray[c], b.From(c+1));
					xArray[c] = xArray[c] * b[c];
				}
			}
			else
			{
				for (int i = 1; i <= N; ++i)
				{
					int c = (N-i);
					Array1D<double> b = a.Column(c);
					ArrayKernels.O(i-1, x.From(c+1), x[c], b.From(c+1));
					x[c] = x[c] * b[c];
				}
			}
		}
		/// <summary>
		/// Unit-diagonal form of LowerMultiply. i starts at 2 because the last column has nothing
		/// below its diagonal and x[N-1] needs no scaling.
		/// </summary>
		private static void LowerUnitMultiply(int N, Array2D<double> a, ArraySlice<double> x)
		{
			
			if (x.Stride == 1)
			{
				Array1D<double> xArray = new Array1D<double>(x.Values, x.Offset);
				for (int i = 2; i <= N; ++i)
				{
					int c = (N-i);
					Array1D<double> b = a.Column(c);
					ArrayKernels.O(i-1, xArray.From(c+1), xArray[c], b.From(c+1));
				}
			}
			else
			{
				for (int i = 2; i <= N; ++i)
				{
					int c = (N-i);
					Array1D<double> b = a.Column(c);
					ArrayKernels.O(i-1, x.From(c+1), x[c], b.From(c+1));
				}
			}
		}

		/// <summary>
		/// Goes upward: x[i] is replaced by what ArrayKernels.O returns for the N - i entries of x
		/// from i and of column i from the diagonal down. These reads reach only x[i..N-1], which
		/// have not been overwritten yet.
		/// </summary>
		private static void LowerTransposeMultiply(int N, Array2D<double> a, ArraySlice<double> x)
		{
			
			if (x.Stride == 1)
			{
				Array1D<double> xArray = new Array1D<double>(x.Values, x.Offset);
				for (int i = 0; i < N; ++i) xArray[i] = ArrayKernels.O(N - i, xArray.From(i), a.ColumnFrom(i, i));
			}
			else
			{
				for (int i = 0; i < N; ++i) x[i] = ArrayKernels.O(N - i, x.From(i), a.ColumnFrom(i, i));
			}
		}

		/// <summary>
		/// In the unit variant, N - i - 1 entries starting at row i + 1 are used and the result is
		/// added to x[i]. x[N-1] keeps its value, so i stops at N - 2.
		/// </summary>
		private static void LowerTransposeUnitMultiply(int N, Array2D<double> a, ArraySlice<double> x)
		{
			
			if (x.Stride == 1)
			{
				Array1D<double> xArray = new Array1D<double>(x.Values, x.Offset);
				for (int i = 0; i < N - 1; ++i)
				{
					xArray[i] = xArray[i] + ArrayKernels.O(N - i - 1, xArray.From((i+1)), a.ColumnFrom((i + 1), i));
				}
			}
			else
			{
				for (int i = 0; i < N - 1; ++i) 
					x[i] = x[i] + ArrayKernels.O(N - i - 1, x.From(i + 1), a.ColumnFrom(i + 1, i));
			}
		}

		/// <summary>
		/// Uses the same eight-way routing as TriangularMultiplyInPlace, sending each case to a
		/// solve helper. The non-unit helpers divide by diagonal entries of a without checking
		/// them, so a zero diagonal produces infinities or NaN in x.
		/// </summary>
		public override void TriangularSolveInPlace(MatrixTriangle storageTriangle, TransposeOperation transA, MatrixDiagonal diag, int n, Array2D<double> a, ArraySlice<double> x)
		{
			
			if (storageTriangle == MatrixTriangle.Upper)
			{
				if (transA == TransposeOperation.None || transA == TransposeOperation.Conjugate)
				{
					if (diag == MatrixDiagonal.NonUnitDiagonal)
						UpperSolve(n, a, x);
					else
						UpperUnitSolve(n, a, x);
				}
				else
				{
					if (diag == MatrixDiagonal.NonUnitDiagonal)
						UpperTransposeSolve(n, a, x);
					else
						UpperTransposeUnitSolve(n, a, x);
				}
			}
			else
			{
				if (transA == TransposeOperation.None || transA == TransposeOperation.Conjugate)
				{
					if (diag == MatrixDiagonal.NonUnitDiagonal)
						LowerSolve(n, a, x);
					else
						LowerUnitSolve(n, a, x);
				}
				else
				{
					if (diag == MatrixDiagonal.NonUnitDiagonal)
						LowerTransposeSolve(n, a, x);
					else
						LowerTransposeUnitSolve(n, a, x);
				}
			}
		}

		/// <summary>
		/// Back substitution from the last row. x[k] is divided by a[k, k], and its negative is
		/// passed with the first k entries of column k to ArrayKernels.O. The loop stops at k = 1,
		/// and x[0] is divided by a[0, 0] afterwards, because row 0 has nothing above the diagonal
		/// to pass.
		/// </summary>
		private static void UpperSolve(int N, Array2D<double> a, ArraySlice<double> x)
		{
			
			for (int k = N-1; k > 0; --k)
			{
				Array1D<double> aArray = a.Column(k);
				double w;
				x[k] = w = x[k] / aArray[k];
				ArrayKernels.O(k, x, -w, aArray);
			}
			x[0] /= a[0, 0]; 
		}

		/// <summary>
		/// With a unit diagonal there is no division, and k = 0 needs no step of its own.
		/// </summary>
		private static void UpperUnitSolve(int N, Array2D<double> a, ArraySlice<double> x)
		{
			
			for (int k = N-1; k > 0; --k) ArrayKernels.O(k, x, -x[k], a.Column(k));
		}

		/// <summary>
		/// Forward substitution: k goes up, x[k] is divided by a[k, k], and the result is passed
		/// negated with the N - k - 1 entries below it. For k = N - 1 the count is 0.
		/// </summary>
		private static void LowerSolve(int N, Array2D<double> a, ArraySlice<double> x)
		{
			
			for (int k = 0; k < N; ++k)
			{
				Array1D<double> aArray = a.Column(k);
				double w;
				x[k] = w = x[k] / aArray[k];
				ArrayKernels.O(N - (k + 1), x.From(k + 1), -w, aArray.From(k + 1));
			}
		}

		/// <summary>
		/// Unit form of LowerSolve. ColumnFrom(k + 1, k) starts column k just below the diagonal,
		/// the same range as aArray.From(k + 1) in LowerSolve.
		/// </summary>
		private static void LowerUnitSolve(int N, Array2D<double> a, ArraySlice<double> x)
		{
			
			for (int k = 0; k < N; ++k) ArrayKernels.O(N - (k + 1), x.From(k + 1), -x[k], a.ColumnFrom(k + 1, k));
		}

		/// <summary>
		/// Goes down the rows. ArrayKernels.V over the first k entries of column k and of x is
		/// subtracted from x[k], and the result is divided by a[k, k]. The order is ascending
		/// because x[0..k-1] must already be solved when step k reads them.
		/// </summary>
		private static void UpperTransposeSolve(int N, Array2D<double> a, ArraySlice<double> x)
		{
			
			for (int k = 0; k < N; ++k)
			{
				Array1D<double> aArray = a.Column(k);
				x[k] = (x[k] - ArrayKernels.V(k, aArray, x)) / aArray[k];

			}
		}

		/// <summary>
		/// Same as UpperTransposeSolve without the division by the diagonal.
		/// </summary>
		private static void UpperTransposeUnitSolve(int N, Array2D<double> a, ArraySlice<double> x)
		{
			
			for (int k = 0; k < N; ++k) x[k] = x[k] - ArrayKernels.V(k, a.Column(k), x);
		}

		/// <summary>
		/// Reverse of UpperTransposeSolve: x[N-1] is divided first, then k goes down, and each step
		/// reads the already-solved x[k+1..N-1] and column k below its diagonal.
		/// </summary>
		private static void LowerTransposeSolve(int N, Array2D<double> a, ArraySlice<double> x)
		{
			
			x[N - 1] = x[N - 1] / a[N - 1, N - 1];
			for (int k = N - 2; k >= 0; --k)
			{
				Array1D<double> aArray = a.Column(k);
				x[k] = (x[k] - ArrayKernels.V(N - k - 1, aArray.From(k + 1), x.From(k + 1))) / aArray[k];
			}
		}

		/// <summary>
		/// Starts at N - 2, because with a unit diagonal the last entry needs no change.
		/// </summary>
		private static void LowerTransposeUnitSolve(int N, Array2D<double> a, ArraySlice<double> x)
		{
			
			for (int k = N - 2; k >= 0; --k)
			{
                Array1D<double> aArray = a.ColumnFrom(k+1, k);
                x[k] = x[k] - ArrayKernels.V(N - k - 1, aArray, x.From(k + 1));
			}
		}

		/// <summary>
		/// y is scaled by beta through MultiplyInPlace before any update, even when alpha is 0.
		/// Only the triangle named by storageTriangle is read. For column j, the kernel receives
		/// the off-diagonal part on that side together with temp1 = alpha·x[j]. Its return value is
		/// scaled by alpha, and the diagonal term temp1·a[j, j] is added to y[j] separately.
		/// </summary>
		public override void SymmetricMultiplyAndAddInPlace(MatrixTriangle storageTriangle, int n, double alpha, Array2D<double> a, ArraySlice<double> x, double beta, ArraySlice<double> y)
		{
			MultiplyInPlace(n, beta, y);

			if (storageTriangle == MatrixTriangle.Upper)
			{
				for (int j = 0; j < n; ++j)
				{
					double temp1 = alpha * x[j];
					Array1D<double> aArray = a.Column(j);
					double temp2 = ArrayKernels.O(j, y, temp1, aArray, x);
					y[j] = y[j] + (temp1 * aArray[j] + alpha * temp2);
				}
			}
			else
			{
				// With lower storage, the off-diagonal part of column j is the n - j - 1 entries
				// from row j + 1, and x and y are offset the same way.
				for (int j = 0; j < n; ++j)
				{
					Array1D<double> aArray = a.Column(j);
					double temp1 = alpha * x[j];
					double temp2 = ArrayKernels.O(n - j - 1, y.From(j + 1), temp1, aArray.From(j + 1), x.From(j + 1));
					y[j] = y[j] + (temp1 * aArray[j] + alpha * temp2);
				}
			}
		}

		/// <summary>
		/// Works column by column: column j of a is passed with m, the scalar alpha·y[j] and x, and
		/// the stride of x selects the O or V overload. Columns whose y[j] is exactly 0 are skipped
		/// without a call; alpha itself is not tested.
		/// </summary>
		public override void RankUpdate(int m, int n, double alpha, ArraySlice<double> x, ArraySlice<double> y, Array2D<double> a)
		{
			
			if (x.Stride == 1)
			{
				Array1D<double> xArray = x.AsArray1D();
				for (int j = 0; j < n; ++j)
				{
					if (y[j] != 0) ArrayKernels.O(m, a.Column(j), (alpha * y[j]), xArray);
				}
			}
			else
			{
				for (int j = 0; j < n; ++j)
				{
					if (y[j] != 0) ArrayKernels.V(m, a.Column(j), alpha * y[j], x);
				}
			}
		}

		/// <summary>
		/// Only the stored triangle is updated. In upper storage, column j gets rows 0..j (j + 1
		/// entries, diagonal included) with the scalar alpha·x[j]. In lower storage, column j gets
		/// rows j..n-1 through ColumnFrom(j, j), with x taken from j.
		/// </summary>
		public override void SymmetricRankUpdate(MatrixTriangle storageTriangle, int n, double alpha, ArraySlice<double> x, Array2D<double> a)
		{
			if (storageTriangle == MatrixTriangle.Upper)
			{
				for (int j = 0; j < n; ++j)
					ArrayKernels.V((j + 1), a.Column(j), (alpha * x[j]), x);
			}
			else
			{
				for (int j = 0; j < n; ++j)
					ArrayKernels.V((n - j), a.ColumnFrom(j, j), alpha * x[j], x.From(j));
			}
		}

		/// <summary>
		/// Each column receives two calls over the same rows as the one-vector form: one with
		/// alpha·y[j] paired with x, and one with alpha·x[j] paired with y.
		/// </summary>
		public override void SymmetricRankUpdate(MatrixTriangle storageTriangle, int n, double alpha, ArraySlice<double> x, ArraySlice<double> y, Array2D<double> a)
		{
			if (storageTriangle == MatrixTriangle.Upper)
			{
				for (int j = 0; j < n; ++j)
				{
					Array1D<double> aArray = a.Column(j);
					ArrayKernels.V((j + 1), aArray, alpha * y[j], x);
					ArrayKernels.V((j + 1), aArray, alpha * x[j], y);
				}
			}
			else
			{
				for (int j = 0; j < n; ++j)
				{
					Array1D<double> aArray = a.ColumnFrom(j, j);
					double q = alpha * y[j];
					double r = alpha * x[j];
					ArrayKernels.V((n - j), aArray, q, x.From(j));
					ArrayKernels.V((n - j), aArray, r, y.From(j));
				}
			}
		}

		/// <summary>
		/// a holds kl sub- and ku superdiagonals in band form: matrix row r of column j sits at
		/// band row ku - j + r, which is why ColumnFrom starts at ku - j + l. Rows l..u-1 are the
		/// in-band rows of column j that also lie inside 0..m-1. Example ku = 1, kl = 2, m = n = 5:
		/// j = 0 gives l = 0, u = 3, three entries from band row 1; j = 4 gives l = 3, u = 5, two
		/// entries from band row 0.
		/// </summary>
		public override void BandMultiplyAndAddInPlace(TransposeOperation transA, int m, int n, int kl, int ku, double alpha, Array2D<double> a, ArraySlice<double> x, double beta, ArraySlice<double> y)
		{
			bool noTrans = transA == TransposeOperation.None || transA == TransposeOperation.Conjugate;

			// The length of y depends on transposition: m entries without it, n with it. Neither a
			// nor x is read.
			if (alpha == 0)
			{
				int yLength = n;
				if (noTrans)
					yLength = m;
				ArrayKernels.O(yLength, beta, y);
			}
			else
			{
				if (noTrans)
				{
					ArrayKernels.O(m, beta, y);
					for (int j = 0; j < n; ++j)
					{
						int l = Math.Max(0, j - ku);
						int u = Math.Min(m, j + 1 + kl);
						ArrayKernels.O(u - l, y.From(l), alpha * x[j], a.ColumnFrom(ku - j + l, j));
					}
				}
				else
				{
					// The transposed branch scales n entries of y, then adds to each y[j] alpha
					// times ArrayKernels.V over the band part of column j and x from row l.
					ArrayKernels.O(n, beta, y);
					for (int j = 0; j < n; ++j)
					{
						int l = Math.Max(0, j - ku);
						int u = Math.Min(m, j + 1 + kl);
						y[j] = y[j] + alpha * ArrayKernels.V(u - l, a.ColumnFrom(ku - j + l, j), x.From(l));

					}
				}
			}
		}

		/// <summary>
		/// y is scaled by beta first, and then alpha = 0 returns. Unlike the dense
		/// SymmetricMultiplyAndAddInPlace, this version skips the loop when alpha is 0.
		/// </summary>
		public override void BandSymmetricMultiplyAndAddInPlace(MatrixTriangle storageTriangle, int n, int k, double alpha, Array2D<double> a, ArraySlice<double> x, double beta, ArraySlice<double> y)
		{
			MultiplyInPlace(n, beta, y);

			if (alpha == 0) return;

			if (storageTriangle == MatrixTriangle.Upper)
			{
				// Upper band storage keeps column j's diagonal at band row k, and matrix row r
				// maps to band row k - j + r. So i + l is the band row of the first in-band row l
				// = max(0, j - k). For j = 0 nothing lies above the diagonal, so temp2 is 0 and no
				// kernel call is made.
				for (int j = 0; j < n; ++j)
				{
					double temp1 = alpha * x[j];
					int i = k - j;
					int l = Math.Max(0, j - k);
					double temp2 = j == 0 ? 0 : ArrayKernels.O(j - l, y.From(l), temp1, a.ColumnFrom(i + l, j), x.From(l));
					y[j] = y[j] + (temp1 * a[k, j] + alpha * temp2);
				}
			}
			else
			{
				for (int j = 0; j < n; ++j)
				{
					// Lower band storage keeps the diagonal at band row 0, and i + j + 1 is always
					// 1, the first subdiagonal. cnt = min(n, j + k + 1) - (j + 1) counts the
					// in-band rows below the diagonal. Example n = 5, k = 2: j = 3 gives cnt = 1,
					// and j = 4 gives 0 and skips the call. Here the diagonal term is added before
					// the kernel call; in the upper branch it is added after.
					double temp1 = alpha * x[j];
					y[j] = y[j] + temp1*a[0, j];
					int i = -j;
					int cnt = (Math.Min(n, j + k + 1) - (j + 1));
					double temp2 =  cnt == 0 ? 0 : ArrayKernels.O(cnt, y.From(j + 1), temp1, a.ColumnFrom(i + j + 1, j), x.From(j + 1));
					y[j] = y[j] + alpha * temp2;
				}
			}
		}

		/// <summary>
		/// Uses the same eight-way routing as TriangularMultiplyInPlace, sending each case to the
		/// band overloads that take the bandwidth k.
		/// </summary>
		public override void BandTriangularMultiplyInPlace(MatrixTriangle storageTriangle, TransposeOperation transA, MatrixDiagonal diag, int n, int k, Array2D<double> a, ArraySlice<double> x)
		{
			
			if (storageTriangle == MatrixTriangle.Upper)
			{
				if (transA == TransposeOperation.None || transA == TransposeOperation.Conjugate)
				{
					if (diag == MatrixDiagonal.NonUnitDiagonal)
						UpperMultiply(n, k, a, x);
					else
						UpperUnitMultiply(n, k, a, x);
				}
				else
				{
					if (diag == MatrixDiagonal.NonUnitDiagonal)
						UpperTransposeMultiply(n, k, a, x);
					else
						UpperTransposeUnitMultiply(n, k, a, x);
				}
			}
			else
			{
				if (transA == TransposeOperation.None || transA == TransposeOperation.Conjugate)
				{
					if (diag == MatrixDiagonal.NonUnitDiagonal)
						LowerMultiply(n, k, a, x);
					else
						LowerUnitMultiply(n, k, a, x);
				}
				else
				{
					if (diag == MatrixDiagonal.NonUnitDiagonal)
						LowerTransposeMultiply(n, k, a, x);
					else
						LowerTransposeUnitMultiply(n, k, a, x);
				}
			}
		}
		/// <summary>
		/// Band form of UpperMultiply. The diagonal of column i sits at band row K, and matrix row
		/// r at band row K + r - i, so the in-band rows index..i-1, with index = max(0, i - K),
		/// start at band row K + index - i. x[0] is scaled first because column 0 has nothing above
		/// its diagonal. Example K = 2: i = 5 gives index 3 and two entries from band row 0; i = 1
		/// gives one entry from band row 1.
		/// </summary>
		private static void UpperMultiply(int N, int K, Array2D<double> a, ArraySlice<double> x)
		{
			
			if (x.Stride == 1)
			{
				Array1D<double> xArray = new Array1D<double>(x.Values, x.Offset);
				xArray[0] *= (a[K, 0]);
				for (int i = 1; i < N; ++i)
				{
					Array1D<double> b = a.Column(i);
					int index = Math.Max(0, i - K);
					int j = (i);
					ArrayKernels.O(j - index, xArray.From(index), xArray[i], b.From(K + index - i));
					xArray[i] = xArray[i]*(b[K]);
				}
			}
			else
			{
				x[0] *= (a[K, 0]);
				for (int i = 1; i < N; ++i)
				{
					Array1D<double> b = a.Column(i);
					int index = Math.Max(0, i - K);
					int j = (i);
					ArrayKernels.O(j - index, x.From(index), x[i], b.From(K + index - i));
					x[i] = x[i] * b[K];
				}
			}
		}

		/// <summary>
		/// Uses the same ranges as the band UpperMultiply without diagonal scaling, so x[0] is
		/// never touched.
		/// </summary>
		private static void UpperUnitMultiply(int N, int K, Array2D<double> a, ArraySlice<double> x)
		{
			
			if (x.Stride == 1)
			{
				Array1D<double> xArray = new Array1D<double>(x.Values, x.Offset);
				for (int i = 1; i < N; ++i)
				{
					int index = Math.Max(0, i - K);
					int j = (i);
					ArrayKernels.O(j - index, xArray.From(index), xArray[i], a.ColumnFrom(K + index - i, i));
				}
			}
			else
			{
				for (int i = 1; i < N; ++i)
				{
					int index = Math.Max(0, i - K);
					int j = (i);
					ArrayKernels.O(j - index, x.From(index), x[i], a.ColumnFrom(K + index - i, i));
				}
			}
		}

		/// <summary>
		/// i runs downward, and x[i] becomes ArrayKernels.O over rows index..i, diagonal included,
		/// which is i + 1 - index entries. Every row read has an index at or below i and so still
		/// holds its input value.
		/// </summary>
		private static void UpperTransposeMultiply(int N, int K, Array2D<double> a, ArraySlice<double> x)
		{
			
			if (x.Stride == 1)
			{
				Array1D<double> xArray = new Array1D<double>(x.Values, x.Offset);
                for (int i = N - 1; i >= 0; --i)
				{
					int index = Math.Max(0, (i) - K);
					int cnt = (i + 1);
					xArray[i] = ArrayKernels.O(cnt - index, xArray.From(index), a.ColumnFrom(K+ index - i, i));
				}
			}
			else
			{
				for (int i = N - 1; i >= 0; --i)
				{
					int index = Math.Max(0, (i) - K);
					int cnt = (i + 1);
					x[ i] = ArrayKernels.O(cnt - index, x.From(index), a.ColumnFrom(K + index - i, i));
				}
			}
		}

		/// <summary>
		/// The diagonal is excluded (count i - index) and the result is added to x[i]; x[0] has no
		/// off-diagonal entries, so i stops at 1.
		/// </summary>
		private static void UpperTransposeUnitMultiply(int N, int K, Array2D<double> a, ArraySlice<double> x)
		{
			
			if (x.Stride == 1)
			{
				Array1D<double> xArray = new Array1D<double>(x.Values, x.Offset);
                for (int i = N - 1; i > 0; --i)
				{
					int index = Math.Max(0, (i) - K);
					int cnt = (i);
                    xArray[i] = xArray[i] + ArrayKernels.O(cnt - index, xArray.From(index), a.ColumnFrom(K + index - i, i));
				}
			}
			else
			{
                for (int i = N - 1; i > 0; --i)
				{
					int index = Math.Max(0, (i) - K);
					int cnt = (i);
					x[i] = x[i] + ArrayKernels.O(cnt - index, x.From(index), a.ColumnFrom(K + index - i, i));
				}
			}
		}

		/// <summary>
		/// In lower band layout the diagonal of column j is at band row 0. b = ColumnFrom(1, j)
		/// starts at the first subdiagonal, so b[-1] reads the diagonal. cnt = min(i - 1, K) is the
		/// number of in-band rows below j. Columns go from last to first, as in the dense
		/// LowerMultiply. Example N = 5, K = 2: j = 4 has cnt 0, j = 3 has 1 and j = 1 has 2.
		/// </summary>
		private static void LowerMultiply(int N, int K, Array2D<double> a, ArraySlice<double> x)
		{
			
			if (x.Stride == 1)
			{
				Array1D<double> xArray = new Array1D<double>(x.Values, x.Offset);
				for (int i = 1; i <= N; ++i)
				{
					int j = N-i;
					Array1D<double> b = a.ColumnFrom(1, j);
					int cnt = Math.Min(i-1, K);
					ArrayKernels.O(cnt, xArray.From(j+1), xArray[j], b);
					xArray[j] = xArray[j] * b[-1];
				}
			}
			else
			{
				for (int i = 1; i <= N; ++i)
				{
					int j = N-i;
					Array1D<double> b = a.ColumnFrom(1, j);
					int cnt = Math.Min(i-1, K);
					ArrayKernels.O(cnt, x.From(j+1), x[j], b);
					x[j] = x[j]*b[-1];
				}
			}
		}

		/// <summary>
		/// Same ranges as the band LowerMultiply, without the diagonal scaling; the last column is
		/// skipped.
		/// </summary>
		private static void LowerUnitMultiply(int N, int K, Array2D<double> a, ArraySlice<double> x)
		{
			if (x.Stride == 1)
			{
				Array1D<double> xArray = new Array1D<double>(x.Values, x.Offset);
				for (int i = 2; i <= N; ++i)
				{
					int j = N - i;
					Array1D<double> b = a.ColumnFrom(1, j);
					int cnt = Math.Min(i - 1, K);
					ArrayKernels.O(cnt, xArray.From(j + 1), xArray[j], b);
				}
			}
			else
			{
				for (int i = 2; i <= N; ++i)
				{
					int j = N - i;
					Array1D<double> b = a.ColumnFrom(1, j);
					int cnt = Math.Min(i - 1, K);
					ArrayKernels.O(cnt, x.From(j + 1), x[j], b);
				}
			}
		}

		/// <summary>
		/// j ascends, and x[j] becomes ArrayKernels.O over rows j..u-1 with u = min(N, j + 1 + K).
		/// ColumnFrom(l - j, j) is ColumnFrom(0, j) and begins at the diagonal. Only x[j] and later
		/// entries are read, and those still hold input values.
		/// </summary>
		private static void LowerTransposeMultiply(int N, int K, Array2D<double> a, ArraySlice<double> x)
		{
			
			if ( x.Stride == 1)
			{
				Array1D<double> xArray = new Array1D<double>(x.Values, x.Offset);
				for (int j = 0; j < N; ++j)
				{
					int l = (j);
                    int u = Math.Min(N, j+1+K);
                    xArray[j] = ArrayKernels.O(u - l, xArray.From(l), a.ColumnFrom((l - j), j));
				}
			}
			else
			{
				for (int j = 0; j < N; ++j)
				{
					int l = (j);
                    int u = Math.Min(N, j + 1 + K);
                    x[j] = ArrayKernels.O(u - l, x.From(l), a.ColumnFrom((l - j), j));
				}
			}
		}

		/// <summary>
		/// Starts at row j + 1, which is band row 1, and adds the result to x[j]; the last entry
		/// keeps its value.
		/// </summary>
		private static void LowerTransposeUnitMultiply(int N, int K, Array2D<double> a, ArraySlice<double> x)
		{
			
			if (x.Stride == 1)
			{
				Array1D<double> xArray = new Array1D<double>(x.Values, x.Offset);
				for (int j = 0; j < N - 1; ++j)
				{
					int l = j + 1;
                    int u = Math.Min(N, (j + 1) + K);
                    xArray[j] = xArray[j] + ArrayKernels.O(u - l, xArray.From(l), a.ColumnFrom((l - j), j));
				}
			}
			else
			{
				for (int j = 0; j < N - 1; ++j)
				{
					int l = j + 1;
					int u = Math.Min(N, (j + 1) + K);
					x[j] = x[j] + ArrayKernels.O(u - l, x.From(l), a.ColumnFrom((l - j), j));
				}
			}
		}

		/// <summary>
		/// Uses the same eight-way routing as BandTriangularMultiplyInPlace, sending each case to
		/// the band solve overloads.
		/// </summary>
		public override void BandTriangularSolveInPlace(MatrixTriangle storageTriangle, TransposeOperation transA, MatrixDiagonal diag, int n, int k, Array2D<double> a, ArraySlice<double> x)
		{
			
			if (storageTriangle == MatrixTriangle.Upper)
			{
				if (transA == TransposeOperation.None || transA == TransposeOperation.Conjugate)
				{
					if (diag == MatrixDiagonal.NonUnitDiagonal)
						UpperSolve(n, k, a, x);
					else
						UpperUnitSolve(n, k, a, x);
				}
				else
				{
					if (diag == MatrixDiagonal.NonUnitDiagonal)
						UpperTransposeSolve(n, k, a, x);
					else
						UpperTransposeUnitSolve(n, k, a, x);
				}
			}
			else
			{
				if (transA == TransposeOperation.None || transA == TransposeOperation.Conjugate)
				{
					if (diag == MatrixDiagonal.NonUnitDiagonal)
						LowerSolve(n, k, a, x);
					else
						LowerUnitSolve(n, k, a, x);
				}
				else
				{
					if (diag == MatrixDiagonal.NonUnitDiagonal)
						LowerTransposeSolve(n, k, a, x);
					else
						LowerTransposeUnitSolve(n, k, a, x);
				}
			}
		}

		/// <summary>
		/// Back substitution down the columns. x[j] is divided by the diagonal b[K], then passed
		/// negated with rows l..j-1 of column j, where l = max(0, j - K) and the band rows start at
		/// K + l - j. For j = 0 the count is 0.
		/// </summary>
		private static void UpperSolve(int N, int K, Array2D<double> a, ArraySlice<double> x)
		{
			
			for (int j = N - 1; j >= 0; --j)
			{
				Array1D<double> b = a.Column(j);
				x[j] = x[j]/(b[K]);
                int l = Math.Max(0, j-K);
                int u = j;
                ArrayKernels.O(u-l, x.From(l), -x[j], b.From((K + l - j)));
			}
		}

		/// <summary>
		/// Same ranges as the band UpperSolve, without the division by b[K].
		/// </summary>
		private static void UpperUnitSolve(int N, int K, Array2D<double> a, ArraySlice<double> x)
		{
			
			for (int j = N - 1; j >= 0; --j)
			{
				Array1D<double> b = a.Column(j);
				int l = Math.Max(0, j - K);
				int u = j;
				ArrayKernels.O(u-l, x.From(l), -x[j], b.From(K + l - j));
			}
		}

		/// <summary>
		/// j ascends. The in-band rows l..j-1 above the diagonal are already solved; their
		/// ArrayKernels.O result is subtracted and the difference divided by b[K].
		/// </summary>
		private static void UpperTransposeSolve(int N, int K, Array2D<double> a, ArraySlice<double> x)
		{
			
			for (int j = 0; j < N; ++j)
			{
				Array1D<double> b = a.Column(j);
				int l = Math.Max(0, (j) - K);
                int u = j;
                x[j] = (x[j] - ArrayKernels.O(u - l, x.From(l), b.From(K + l - j)))/(b[K]);
			}
		}

		/// <summary>
		/// Same as the band UpperTransposeSolve without the division; ColumnFrom places band row K
		/// + l - j at index 0.
		/// </summary>
		private static void UpperTransposeUnitSolve(int N, int K, Array2D<double> a, ArraySlice<double> x)
		{
			
			for (int j = 0; j < N; ++j)
			{
				int l = Math.Max(0, (j) - K);
                int u = j;
                x[j] = x[j] - ArrayKernels.O(u - l, x.From(l), a.ColumnFrom(K + l - j, j));
			}
		}

		/// <summary>
		/// Forward substitution. The diagonal is at band row 0, and the u = min(N - j - 1, K)
		/// in-band rows below j start at band row 1 and line up with x from j + 1. Example N = 4, K
		/// = 2: j = 0 passes 2, j = 2 passes 1, and j = 3 passes 0.
		/// </summary>
		private static void LowerSolve(int N, int K, Array2D<double> a, ArraySlice<double> x)
		{
			
			for (int j = 0; j < N; ++j)
			{
				Array1D<double> b = a.Column(j);
				double temp; 
				x[j] = temp = x[j]/(b[0]);
                int l = 1;
                int u = Math.Min(N-j-1, K);
                ArrayKernels.O(u, x.From(j+1), -temp, b.From(l));
			}
		}

		/// <summary>
		/// Same as the band LowerSolve without dividing by b[0].
		/// </summary>
		private static void LowerUnitSolve(int N, int K, Array2D<double> a, ArraySlice<double> x)
		{
			
			for (int j = 0; j < N; ++j)
			{
				Array1D<double> b = a.Column(j);
                int l = 1;
                int u = Math.Min(N-j-1, K);
                ArrayKernels.O(u, x.From(j+1), -x[j], b.From(l));
			}
		}

		/// <summary>
		/// j descends. The in-band rows j + 1..u - 1 read x values that are already solved; their
		/// ArrayKernels.O result is subtracted and the difference divided by b[0].
		/// </summary>
		private static void LowerTransposeSolve(int N, int K, Array2D<double> a, ArraySlice<double> x)
		{
			
			for (int j = N - 1; j >= 0; --j)
			{
				Array1D<double> b = a.Column(j);
                int l = j + 1;
                int u = Math.Min(N, j + 1 + K);
                x[j] = (x[j] - ArrayKernels.O(u - l, x.From(l), b.From(1)))/(b[0]);
			}
		}

		/// <summary>
		/// Same as the band LowerTransposeSolve without the division.
		/// </summary>
		private static void LowerTransposeUnitSolve(int N, int K, Array2D<double> a, ArraySlice<double> x)
		{
			
			for (int j = N - 1; j >= 0; --j)
			{
				Array1D<double> b = a.Column(j);
                int l = j + 1;
                int u = Math.Min(N,j+1+K);
                x[j] = x[j] - ArrayKernels.O(u - l, x.From(l), b.From(1));
			}
		}

		/// <summary>
		/// When the leading dimension equals N, the N0 columns lie back to back, so the whole N·N0
		/// block goes to one call as a flat Array1D; otherwise each column is handled separately.
		/// alpha = 0 uses the generic O&lt;double&gt; overload with 0.0. In the per-column path
		/// alpha = 1 makes no call, while the flat path still makes one.
		/// </summary>
		public void ScaleInPlace(int N, int N0, double alpha, Array2D<double> a)
		{
			
			if (N == a.LeadingDimension)
			{
				if (alpha == 0) ArrayKernels.O<double>(N * N0, 0.0, a.AsArray1D());
				else ArrayKernels.O(N * N0, alpha, a.AsArray1D());
			}
			else
			{
				if (alpha == 0)
				{
					for (int i = 0; i < N0; i++) ArrayKernels.O<double>(N, 0.0, a.Column(i));
				}
				else if (alpha != 1)
				{
					for (int i = 0; i < N0; i++) ArrayKernels.O(N, alpha, a.Column(i));
					
				}
			}
		}

		/// <summary>
		/// In upper storage, column i covers rows 0..i, i + 1 entries. In lower storage, column i
		/// runs from the diagonal down for N0 - i entries, so the lower count comes from N0 rather
		/// than N. The lower branch has no alpha = 1 shortcut.
		/// </summary>
		public void ScaleInPlace(int N, int N0, MatrixTriangle mt, double alpha, Array2D<double> a)
		{
			
			if (mt == MatrixTriangle.Upper)
			{
				if (alpha == 0)
				{
					for (int i = 0; i < N0; i++) ArrayKernels.O<double>(i + 1, 0.0, a.Column(i));
				}
				else if (alpha != 1)
				{
					for (int i = 0; i < N0; i++) ArrayKernels.O(i + 1, alpha, a.Column(i));
				}
			}
			else
			{
				if (alpha == 0)
				{
					for (int i = 0; i < N0; i++) ArrayKernels.O<double>(N0 - i, 0.0, a.ColumnFrom(i, i));
				}
				else
				{
					for (int i = 0; i < N0; i++) ArrayKernels.O(N0 - i, alpha, a.ColumnFrom(i, i));
				}
			}
		}
		#endregion

		#region Level 3 (BLAS3) operations

		#region Matrix Multiply Variants
		/// <summary>
		/// Builds c one column at a time with GeneralMatrixVectorKernels, always through the
		/// overload that takes alpha and beta. Column j of op(b) is b.Column(j) without
		/// transposition and b.Row(j) with it. A transposed a is described to the kernel by its
		/// stored shape, k rows by m columns, which is why the arguments are (k, m).
		/// </summary>
		public override void MultiplyAndAddInPlace(TransposeOperation transA, TransposeOperation transB, int m, int n, int k, double alpha, Array2D<double> a, Array2D<double> b, double beta, Array2D<double> c)
		{
            
			if (transB == TransposeOperation.None || transB == TransposeOperation.Conjugate)
			{
				if (transA == TransposeOperation.None || transA == TransposeOperation.Conjugate)
				{
					for (int j = 0; j < n; ++j)
						GeneralMatrixVectorKernels.MultiplyAndAddInPlace(m, k, alpha, a, b.Column(j), beta, c.Column(j));
				}
				else
				{
					for (int j = 0; j < n; ++j)
						GeneralMatrixVectorKernels.TransposeMultiplyAndAddInPlace(k, m, alpha, a, b.Column(j), beta, c.Column(j));
				}
			}
			else
			{
				if (transA == TransposeOperation.None || transA == TransposeOperation.Conjugate)
				{
					for (int j = 0; j < n; ++j)
						GeneralMatrixVectorKernels.MultiplyAndAddInPlace(m, k, alpha, a, b.Row(j), beta, c.Column(j));
				}
				else
				{
					for (int j = 0; j < n; ++j)
						GeneralMatrixVectorKernels.TransposeMultiplyAndAddInPlace(k, m, alpha, a, b.Row(j), beta, c.Column(j));
				}
			}
		}

		/// <summary>
		/// Side Left processes each column of b and c against the m×m a; side Right combines
		/// columns of b weighted by entries of the n×n a. Only the named triangle of a is read, and
		/// entries on the other side are taken from their mirror positions.
		/// </summary>
		public override void SymmetricMultiplyAndAddInPlace(MatrixOperationSide side, MatrixTriangle storageTriangle, int m, int n, double alpha, Array2D<double> a, Array2D<double> b, double beta, Array2D<double> c)
		{
			
			if (side == MatrixOperationSide.Left)
			{
				if (storageTriangle == MatrixTriangle.Upper)
				{
					// Each c column is scaled by beta up front, then the rows go upward following
					// the same per-column pattern as the Level 2 SymmetricMultiplyAndAddInPlace.
					for (int j = 0; j < n; ++j)
					{
						Array1D<double> bColumn = b.Column(j);
						Array1D<double> cColumn = c.Column(j);
						ArrayKernels.O(m, beta, cColumn);
						for (int i = 0; i < m; ++i)
						{
							Array1D<double> aColumn = a.Column(i);
							double temp1 = alpha * bColumn[i];
							double temp2 = ArrayKernels.O(i, cColumn, temp1, aColumn, bColumn);
							cColumn[i] = cColumn[i] + (temp1 * aColumn[i] + alpha * temp2);
						}
					}
				}
				else
				{
					for (int j = 0; j < n; ++j)
					{
						// Rows go from m - 1 down to 0. Step i adds to rows l > i of c and then
						// sets row i; no step touches a row above its own index, so c[i, j] still
						// holds its input value when step i scales it by beta. With beta = 0 that
						// input is not read, so a NaN or infinity already in c does not carry over
						// as 0·NaN.
						for (int i = m - 1; i >= 0; --i)
						{
							double temp1 = alpha * b[i, j];
							double temp2 = 0;
							for (int l = i + 1; l < m; ++l)
							{
								c[l, j] = c[l, j] + temp1 * a[l, i];
								temp2 = temp2 + b[l, j] * a[l, i];
							}

							if (beta == 0)
								c[i, j] = temp1 * a[i, i] + alpha * temp2;
							else
								c[i, j] = beta * c[i, j] + temp1 * a[i, i] + alpha * temp2;
						}
					}
				}
			}
			else
			{
				if (storageTriangle == MatrixTriangle.Upper)
				{
					// Column j of c is scaled by beta, then receives the columns of b weighted by
					// alpha and entries of a. For l < j the weight is a[l, j], and for l > j it is
					// the mirrored a[j, l], so only the upper triangle is read.
					for (int j = 0; j < n; ++j)
					{
						Array1D<double> cColumn = c.Column(j);
						ArrayKernels.O(m, beta, cColumn);
						for (int l = 0; l < j; ++l)
							ArrayKernels.O(m, cColumn, alpha * a[l, j], b.Column(l));
						ArrayKernels.O(m, cColumn, alpha * a[j, j], b.Column(j));
						for (int l = j + 1; l < n; ++l)
							ArrayKernels.O(m, cColumn, alpha * a[j, l], b.Column(l));
					}
				}
				else
				{
					for (int j = 0; j < n; ++j)
					{
						// Lower storage reads the same values from the other side: a.Row(j)
						// supplies a[j, l] for l < j, and column j supplies a[l, j] for l ≥ j.
						Array1D<double> c0Column = c.Column(j);
						ArrayKernels.O(m, beta, c0Column);
						ArraySlice<double> arow = a.Row(j);
						for (int l = 0; l < j; ++l)
							ArrayKernels.O(m, c0Column, alpha * arow[l], b.Column(l));
						Array1D<double> aColummn = a.Column(j);
						ArrayKernels.O(m, c0Column, alpha * aColummn[j], b.Column(j));
						for (int l = j + 1; l < n; ++l)
							ArrayKernels.O(m, c0Column, alpha * aColummn[l], b.Column(l));
					}
				}
			}
		}

		/// <summary>
		/// Overwrites b in place, one column at a time for side Left and by whole columns of b for
		/// side Right. In each branch the loop direction makes sure every value still needed is
		/// read before it is overwritten.
		/// </summary>
		public override void TriangularMultiplyInPlace(MatrixOperationSide side, MatrixTriangle storageTriangle, TransposeOperation transA, MatrixDiagonal diag, int m, int n, double alpha, Array2D<double> a, Array2D<double> b)
		{
			
			if (side == MatrixOperationSide.Left)
			{
				if (storageTriangle == MatrixTriangle.Upper)
				{
					if (transA == TransposeOperation.None || transA == TransposeOperation.Conjugate)
					{
						if (diag == MatrixDiagonal.NonUnitDiagonal)
						{
							// k ascends. temp = alpha·b[k] is passed with the first k entries of
							// column k, and then b[k] becomes temp·a[k, k]. b[k] is read before it
							// is written, and later rows are not touched until their own step.
							for (int j = 0; j < n; ++j)
							{
								Array1D<double> bColumn = b.Column(j);
								for (int k = 0; k < m; ++k)
								{
									Array1D<double> aColumn = a.Column(k);
									double temp = alpha * bColumn[k];
									ArrayKernels.O(k, bColumn, temp, aColumn);
									bColumn[k] = temp * aColumn[k];
								}
							}
						}
						else
						{
							for (int j = 0; j < n; ++j)
							{
								Array1D<double> bColumn = b.Column(j);
								for (int k = 0; k < m; ++k)
								{
									Array1D<double> aColumn = a.Column(k);
									double temp = alpha * bColumn[k];
									ArrayKernels.O(k, bColumn, temp, aColumn);
									bColumn[k] = temp;
								}
							}
						}
					}
					else
					{
						if (diag == MatrixDiagonal.NonUnitDiagonal)
						{
							for (int j = 0; j < n; ++j)
							{
								Array1D<double> bColumn = b.Column(j);
								// k descends. b[k] is combined with b[0..k-1], which still hold
								// input values because lower-numbered rows are rewritten only at
								// their later steps; alpha is applied to the finished sum.
								for (int k = m - 1; k >= 0; --k)
									bColumn[k] = alpha * (bColumn[k] * a[k, k] + ArrayKernels.O(k, a.Column(k), bColumn));
							}
						}
						else
						{
							for (int j = 0; j < n; ++j)
							{
								Array1D<double> bColumn = b.Column(j);
								for (int k = m - 1; k >= 0; --k)
									bColumn[k] = alpha * (bColumn[k] + ArrayKernels.O(k, a.Column(k), bColumn));
							}
						}
					}
				}
				else
				{
					if (transA == TransposeOperation.None || transA == TransposeOperation.Conjugate)
					{
						if (diag == MatrixDiagonal.NonUnitDiagonal)
						{
							for (int j = 0; j < n; ++j)
							{
								Array1D<double> bColumn = b.Column(j);
								// Mirror of the upper case: k descends, b[k] is replaced first,
								// and the rows below it, k + 1..m - 1, are passed to the kernel.
								// b[k] still holds its input value because earlier steps touched
								// only rows below their own, larger k.
								for (int k = m - 1; k >= 0; --k)
								{
									Array1D<double> aColumn = a.Column(k);
									double temp = alpha * bColumn[k];
									bColumn[k] = temp * aColumn[k];
									ArrayKernels.O(m - (k + 1), bColumn.From(k + 1), temp, aColumn.From(k + 1));
								}
							}
						}
						else
						{
							for (int j = 0; j < n; ++j)
							{
								Array1D<double> bColumn = b.Column(j);
								for (int k = m - 1; k >= 0; --k)
								{
									Array1D<double> aColumn = a.Column(k);
									double temp = alpha * bColumn[k];
									bColumn[k] = temp;
									ArrayKernels.O(m - (k + 1), bColumn.From(k + 1), temp, aColumn.From(k + 1));
								}
							}
						}
					}
					else
					{
						if (diag == MatrixDiagonal.NonUnitDiagonal)
						{
							for (int j = 0; j < n; ++j)
							{
								Array1D<double> bColumn = b.Column(j);
								for (int k = 0; k < m; ++k)
								{
									Array1D<double> aColumn = a.Column(k);
									// k ascends. b[k] is formed from itself and rows k + 1 onward
									// of b, which still hold input values because each step writes
									// only its own row.
									double temp = bColumn[k] * aColumn[k] + ArrayKernels.O(m - (k + 1), aColumn.From(k + 1), bColumn.From(k + 1));
									bColumn[k] = alpha * temp;
								}
							}
						}
						else
						{
							for (int j = 0; j < n; ++j)
							{
								Array1D<double> bColumn = b.Column(j);
								for (int k = 0; k < m; ++k)
								{
									Array1D<double> aColumn = a.Column(k);
									double temp = bColumn[k] + ArrayKernels.O(m - (k + 1), aColumn.From(k + 1), bColumn.From(k + 1));
									bColumn[k] = alpha * temp;
								}
							}
						}
					}
				}
			}
			else
			{
				if (storageTriangle == MatrixTriangle.Upper)
				{
					if (transA == TransposeOperation.None || transA == TransposeOperation.Conjugate)
					{
						if (diag == MatrixDiagonal.NonUnitDiagonal)
						{
							// j descends. Column j is scaled by alpha·a[j, j] and then receives
							// columns k < j weighted by alpha·a[k, j]. Those columns still hold
							// input values because they are rewritten only at later, smaller j.
							for (int j = n - 1; j >= 0; --j)
							{
								Array1D<double> bColumn = b.Column(j);
								Array1D<double> aColumn = a.Column(j);
								ArrayKernels.O(m, alpha * aColumn[j], bColumn);
								for (int k = 0; k < j; ++k)
									ArrayKernels.O(m, bColumn, alpha * aColumn[k], b.Column(k));
							}
						}
						else
						{
							for (int j = n - 1; j >= 0; --j)
							{
								Array1D<double> bColumn = b.Column(j);
								Array1D<double> aColumn = a.Column(j);
								// With a unit diagonal the column is scaled by alpha alone.
								ArrayKernels.O(m, alpha, bColumn);
								for (int k = 0; k < j; ++k)
									ArrayKernels.O(m, bColumn, alpha * aColumn[k], b.Column(k));
							}
						}
					}
					else
					{
						if (diag == MatrixDiagonal.NonUnitDiagonal)
						{
							// i ascends. Before column i is scaled, it is passed, weighted by
							// alpha·a[j, i], into each earlier column j < i; column i is therefore
							// read while still unscaled.
							for (int i = 0; i < n; i++)
							{
								Array1D<double> bColumn_i = b.Column(i);
								Array1D<double> aColumn_i = a.Column(i);
								for (int j = 0; j < i; j++)
									ArrayKernels.O(m, b.Column(j), alpha * aColumn_i[j], bColumn_i);
								ArrayKernels.O(m, alpha * aColumn_i[i], bColumn_i);
							}
						}
						else
						{
							for (int i = 0; i < n; i++)
							{
								Array1D<double> bColumn_i = b.Column(i);
								Array1D<double> aColumn_i = a.Column(i);
								for (int j = 0; j < i; j++) ArrayKernels.O(m, b.Column(j), alpha * aColumn_i[j], bColumn_i);
								ArrayKernels.O(m, alpha, bColumn_i);
							}
						}
					}
				}
				else
				{
					if (transA == TransposeOperation.None || transA == TransposeOperation.Conjugate)
					{
						if (diag == MatrixDiagonal.NonUnitDiagonal)
						{
							// j ascends, mirroring the upper case: columns k > j supply terms
							// weighted by a[k, j] and still hold input values because their steps
							// come later.
							for (int j = 0; j < n; ++j)
							{
								Array1D<double> bColumn = b.Column(j);
								Array1D<double> aColumn = a.Column(j);
								ArrayKernels.O(m, alpha * aColumn[j], bColumn);
								for (int k = j + 1; k < n; ++k)
									ArrayKernels.O(m, bColumn, alpha * aColumn[k], b.Column(k));
							}
						}
						else
						{
							for (int j = 0; j < n; ++j)
							{
								Array1D<double> bColumn = b.Column(j);
								Array1D<double> aColumn = a.Column(j);
								ArrayKernels.O(m, alpha, bColumn);
								for (int k = j + 1; k < n; ++k)
									ArrayKernels.O(m, bColumn, alpha * aColumn[k], b.Column(k));
							}
						}
					}
					else
					{
						// One loop covers both diagonal kinds. j descends, and column j is first
						// passed into later columns k > j with weights alpha·a[k, j]. It is then
						// scaled by alpha·a[j, j], or by alpha alone for a unit diagonal.
						for (int j = n - 1; j >= 0; --j)
						{
							Array1D<double> bColumn = b.Column(j);
							Array1D<double> aColumn = a.Column(j);
							for (int k = j + 1; k < n; ++k)
								ArrayKernels.O(m, b.Column(k), alpha * aColumn[k], bColumn);
							if (diag == MatrixDiagonal.NonUnitDiagonal)
								ArrayKernels.O(m, alpha * aColumn[j], bColumn);
							else
								ArrayKernels.O(m, alpha, bColumn);
						}
					}
				}
			}
		}

		public override void TriangularSolveInPlace(MatrixOperationSide side, MatrixTriangle storageTriangle, TransposeOperation transA, MatrixDiagonal diag, int m, int n, double alpha, Array2D<double> a, Array2D<double> b)
		{
			
			// Routes by side to SolveLeft or SolveRight, which share this method's parameter list.
			if (side == MatrixOperationSide.Left) this.SolveLeft(side, storageTriangle, transA, diag, m, n, alpha, a, b);
			else this.SolveRight(side, storageTriangle, transA, diag, m, n, alpha, a, b);
		}
		
		/// <summary>
		/// Solves in place, one column of b at a time, against the m×m triangle of a. The
		/// untransposed forms scale the whole column by alpha first and then eliminate. The
		/// transposed forms apply alpha to each row as it is reached, as alpha·b[k] minus the
		/// kernel result, so each entry is scaled once either way.
		/// </summary>
		private void SolveLeft(MatrixOperationSide side, MatrixTriangle storageTriangle, TransposeOperation transA, MatrixDiagonal diag, int m, int n, double alpha, Array2D<double> a, Array2D<double> b)
		{
			
			if (storageTriangle == MatrixTriangle.Upper)
			{
				if (transA == TransposeOperation.None || transA == TransposeOperation.Conjugate)
				{
					if (diag == MatrixDiagonal.NonUnitDiagonal)
					{
						for (int j = 0; j < n; ++j)
						{
							Array1D<double> bColumn = b.Column(j);
							ArrayKernels.O(m, alpha, bColumn);
							// Back substitution: k descends, b[k] is divided by a[k, k], and the
							// result is passed negated with the first k entries of column k. A
							// zero diagonal gives infinities or NaN.
							for (int k = m - 1; k >= 0; --k)
							{
								Array1D<double> aColumn = a.Column(k);
								double temp;
								bColumn[k] = temp = bColumn[k] / (aColumn[k]);
								ArrayKernels.O(k, bColumn, -temp, aColumn);
							}
						}
					}
					else
					{
						for (int j = 0; j < n; ++j)
						{
							Array1D<double> bColumn = b.Column(j);
							ArrayKernels.O(m, alpha, bColumn);
							for (int k = m - 1; k >= 0; --k)
							{
								Array1D<double> aColumn = a.Column(k);
								ArrayKernels.O(k, bColumn, -bColumn[k], aColumn);
							}
						}
					}
				}
				else
				{
					if (diag == MatrixDiagonal.NonUnitDiagonal)
					{
						for (int j = 0; j < n; ++j)
						{
							Array1D<double> bColumn = b.Column(j);
							// Forward over k: the first k entries of b are already solved when
							// b[k] is formed, and the division by a[k, k] comes last.
							for (int k = 0; k < m; k++)
							{
								Array1D<double> aColumn = a.Column(k);
								bColumn[k] = (alpha * bColumn[k] - ArrayKernels.O(k, aColumn, bColumn)) / aColumn[k];
							}
						}
					}
					else
					{
						for (int j = 0; j < n; ++j)
						{
							Array1D<double> bColumn = b.Column(j);
							for (int k = 0; k < m; ++k)
							{
								Array1D<double> aColumn = a.Column(k);
								bColumn[k] = alpha * bColumn[k] - ArrayKernels.O(k, aColumn, bColumn);
							}
						}
					}
				}
			}
			else
			{
				if (transA == TransposeOperation.None || transA == TransposeOperation.Conjugate)
				{
					if (diag == MatrixDiagonal.NonUnitDiagonal)
					{
						for (int j = 0; j < n; j++)
						{
							Array1D<double> bColumn = b.Column(j);
							ArrayKernels.O(m, alpha, bColumn);
							// Forward substitution: k ascends, and the solved b[k] is passed
							// negated with the rows below it.
							for (int k = 0; k < m; k++)
							{
								Array1D<double> aColumn = a.Column(k);
								double temp;
								bColumn[k] = temp = bColumn[k] / (aColumn[k]);
								ArrayKernels.O(m - (k + 1), bColumn.From(k + 1), -temp, aColumn.From(k + 1));
							}
						}
					}
					else
					{
						for (int j = 0; j < n; j++)
						{
							Array1D<double> bColumn = b.Column(j);
							ArrayKernels.O(m, alpha, bColumn);
							for (int k = 0; k < m; k++)
							{
								Array1D<double> aColumn = a.Column(k);
								ArrayKernels.O(m - (k + 1), bColumn.From(k + 1), -bColumn[k], aColumn.From(k + 1));
							}
						}
					}
				}
				else
				{
					if (diag == MatrixDiagonal.NonUnitDiagonal)
					{
						for (int j = 0; j < n; j++)
						{
							Array1D<double> bColumn = b.Column(j);
							// Backward over k: rows k + 1 onward are already solved when b[k] is
							// formed.
							for (int k = m - 1; k >= 0; k--)
							{
								Array1D<double> aColumn = a.Column(k);
								bColumn[k] = (alpha * bColumn[k] - ArrayKernels.O(m - (k + 1), aColumn.From(k + 1), bColumn.From(k + 1))) / aColumn[k];
							}
						}
					}
					else
					{
						for (int j = 0; j < n; j++)
						{
							Array1D<double> bColumn = b.Column(j);
							for (int k = m - 1; k >= 0; k--)
							{
								bColumn[k] = alpha * bColumn[k] - ArrayKernels.O(m - (k + 1), a.ColumnFrom(k + 1, k), bColumn.From(k + 1));
							}
						}
					}
				}
			}
		}

		
		/// <summary>
		/// Works on whole columns of b. For a non-unit diagonal, each column is scaled by the
		/// reciprocal 1 / a[j, j] instead of being divided entry by entry; a unit diagonal skips
		/// that step. In the untransposed branches, alpha scaling and the subtraction of
		/// already-solved columns come before that scaling. In the transposed branches, column j is
		/// scaled and then subtracted into the columns still to come before alpha is applied to it.
		/// </summary>
		private void SolveRight(MatrixOperationSide side, MatrixTriangle storageTriangle, TransposeOperation transA, MatrixDiagonal diag, int m, int n, double alpha, Array2D<double> a, Array2D<double> b)
		{
			
			if (storageTriangle == MatrixTriangle.Upper)
			{
				if (transA == TransposeOperation.None || transA == TransposeOperation.Conjugate)
				{
					for (int j = 0; j < n; ++j)
					{
						Array1D<double> bColumn = b.Column(j);
						Array1D<double> aColumn = a.Column(j);
						ArrayKernels.O(m, alpha, bColumn);
						for (int k = 0; k < j; ++k) ArrayKernels.O(m, bColumn, -aColumn[k], b.Column(k));
						if (diag == MatrixDiagonal.NonUnitDiagonal) ArrayKernels.O(m, 1 / aColumn[j], bColumn);
					}
				}
				else
				{
					for (int j = n - 1; j >= 0; --j)
					{
						Array1D<double> aColumn = a.Column(j);
						Array1D<double> bColumn = b.Column(j);
						if (diag == MatrixDiagonal.NonUnitDiagonal) ArrayKernels.O(m, 1 / aColumn[j], bColumn);
						for (int k = 0; k < j; ++k) ArrayKernels.O(m, b.Column(k), -aColumn[k], bColumn);
						ArrayKernels.O(m, alpha, bColumn);
					}
				}
			}
			else
			{
				if (transA == TransposeOperation.None || transA == TransposeOperation.Conjugate)
				{
					for (int j = n - 1; j >= 0; --j)
					{
						Array1D<double> aColumn = a.Column(j);
						Array1D<double> bColumn = b.Column(j);
						ArrayKernels.O(m, alpha, bColumn);
						for (int k = j + 1; k < n; k++) ArrayKernels.O(m, bColumn, -aColumn[k], b.Column(k));
						if (diag == MatrixDiagonal.NonUnitDiagonal) ArrayKernels.O(m, 1 / aColumn[j], bColumn);
					}
				}
				else
				{
					for (int j = 0; j < n; ++j)
					{
						Array1D<double> aColumn = a.Column(j);
						Array1D<double> bColumn = b.Column(j);
						if (diag == MatrixDiagonal.NonUnitDiagonal) ArrayKernels.O(m, 1 / aColumn[j], bColumn);
						for (int k = j + 1; k < n; k++) ArrayKernels.O(m, b.Column(k), -aColumn[k], bColumn);
						ArrayKernels.O(m, alpha, bColumn);
					}
				}
			}
		}


		/// <summary>
		/// Only the named triangle of c is written, and each column's part is scaled by beta first:
		/// rows 0..j for upper storage, rows j..n-1 for lower. Without transposition, column l of a
		/// is passed weighted by alpha·a[j, l]. With transposition, each c[l, j] gets alpha times
		/// ArrayKernels.O over k entries of columns l and j of a.
		/// </summary>
		public override void SymmetricRankUpdate(MatrixTriangle storageTriangle, TransposeOperation trans, int n, int k, double alpha, Array2D<double> a, double beta, Array2D<double> c)
		{
            
			if (storageTriangle == MatrixTriangle.Upper)
			{
				if (trans == TransposeOperation.None || trans == TransposeOperation.Conjugate)
				{
					for (int j = 0; j < n; ++j)
					{
						Array1D<double> cColumn = c.Column(j);
						ArrayKernels.O(j + 1, beta, cColumn);
						for (int l = 0; l < k; ++l)
						{
							Array1D<double> aColumn = a.Column(l);
							ArrayKernels.O(j + 1, cColumn, alpha * aColumn[j], aColumn);
						}
					}
				}
				else
				{
					for (int j = 0; j < n; ++j)
					{
						Array1D<double> cColumn = c.Column(j);
						Array1D<double> aColumn = a.Column(j);
						ArrayKernels.O(j + 1, beta, cColumn);
						for (int l = 0; l <= j; ++l)
						{
							cColumn[l] = cColumn[l] + alpha * ArrayKernels.O(k, a.Column(l), aColumn);
						}
					}
				}
			}
			else
			{
				if (trans == TransposeOperation.None || trans == TransposeOperation.Conjugate)
				{
					for (int j = 0; j < n; ++j)
					{
						// ColumnFrom(j, l) starts column l of a at row j, so aColumn[0] is a[j, l]
						// and the same slice supplies rows j..n-1.
						Array1D<double> cColumn = c.ColumnFrom(j, j);
						ArrayKernels.O(n - j, beta, cColumn);
						for (int l = 0; l < k; ++l)
						{
							Array1D<double> aColumn = a.ColumnFrom(j, l);
							ArrayKernels.O(n - j, cColumn, alpha * aColumn[0], aColumn);
						}
					}
				}
				else
				{
					for (int j = 0; j < n; ++j)
					{
						Array1D<double> cColumn = c.Column(j);
						// Here beta is applied through cColumn.From(j), the lower part of column
						// j, and l runs from j.
						ArrayKernels.O(n - j, beta, cColumn.From(j));
						Array1D<double> aColumn = a.Column(j);
						for (int l = j; l < n; ++l)
						{
							cColumn[l] = cColumn[l] + alpha * ArrayKernels.O(k, a.Column(l), aColumn);
						}
					}
				}
			}
		}

		/// <summary>
		/// Uses the same row ranges and beta scaling as the one-matrix SymmetricRankUpdate, with a
		/// and b appearing in both roles. Without transposition there are two calls per l, weighted
		/// by alpha·b[j, l] and alpha·a[j, l]. With transposition two ArrayKernels.O results are
		/// added to each c[l, j].
		/// </summary>
		public override void SymmetricRankUpdate(MatrixTriangle storageTriangle, TransposeOperation trans, int n, int k, double alpha, Array2D<double> a, Array2D<double> b, double beta, Array2D<double> c)
		{
            
			if (storageTriangle == MatrixTriangle.Upper)
			{
				if (trans == TransposeOperation.None || trans == TransposeOperation.Conjugate)
				{
					for (int j = 0; j < n; ++j)
					{
						Array1D<double> cColumn= c.Column(j);
						ArrayKernels.O((j + 1), beta, cColumn);
						for (int l = 0; l < k; ++l)
						{
							Array1D<double> aColumn = a.Column(l);
							Array1D<double> bColumn = b.Column(l);
							ArrayKernels.O((j + 1), cColumn, alpha * bColumn[j], aColumn);
							ArrayKernels.O((j + 1), cColumn, alpha * aColumn[j], bColumn);
						}
					}
				}
				else
				{
					for (int j = 0; j < n; ++j)
					{
						Array1D<double> cColumn = c.Column(j);
						Array1D<double> aColumn = a.Column(j);
						Array1D<double> bColumn = b.Column(j);
						ArrayKernels.O((j + 1), beta, cColumn);
						for (int l = 0; l <= j; ++l)
						{
							cColumn[l] = cColumn[l] + alpha * ArrayKernels.O(k, b.Column(l), aColumn);
							cColumn[l] = cColumn[l] + alpha * ArrayKernels.O(k, a.Column(l), bColumn);

						}
					}
				}
			}
			else
			{
				if (trans == TransposeOperation.None || trans == TransposeOperation.Conjugate)
				{
					for (int j = 0; j < n; ++j)
					{
						Array1D<double> cColumn = c.ColumnFrom(j, j);
						ArrayKernels.O((n - j), beta, cColumn);
						for (int l = 0; l < k; ++l)
						{
							Array1D<double> aColumn = a.ColumnFrom(j, l);
							Array1D<double> bColumn = b.ColumnFrom(j, l);
							// aColumn[0] and bColumn[0] are a[j, l] and b[j, l], because both
							// slices start at row j.
							ArrayKernels.O((n - j), cColumn, alpha * bColumn[0], aColumn);
							ArrayKernels.O((n - j), cColumn, alpha * aColumn[0], bColumn);
						}
					}
				}
				else
				{
					for (int j = 0; j < n; ++j)
					{
						Array1D<double> cColumn = c.Column(j);
						ArrayKernels.O((n - j), beta, cColumn.From(j));
						Array1D<double> aColumn = a.Column(j);
						Array1D<double> bColumn = b.Column(j);
						for (int l = j; l < n; ++l)
						{
							// In the lower transposed form both products are summed before a
							// single multiplication by alpha; the upper branch adds them to c[l,
							// j] in two separate steps.
							cColumn[l] = cColumn[l] +
								alpha * (ArrayKernels.O(k, a.Column(l), bColumn) +
								ArrayKernels.O(k, b.Column(l), aColumn));

						}
					}
				}
			}
		}
		#endregion
		#endregion
	}
}
