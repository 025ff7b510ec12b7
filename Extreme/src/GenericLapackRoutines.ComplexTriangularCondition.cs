using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;
using Extreme.Mathematics.LinearAlgebra.Implementation;

namespace Extreme
{
    /// <summary>
    /// The complex triangular condition estimate that GenericLapack calls as GenericLapackRoutines&lt;T&gt;.Trcon (ZTRCON),
    /// with the norm ZLANTR, in the form of the double complex ones (LapackRoutines.ComplexTriangularSolvesAndReflectorProducts, LapackRoutines.ComplexNorms).
    /// </summary>
    internal partial class GenericLapackRoutines<A>
    {
		public static void Trcon(MatrixNorm norm, MatrixTriangle triangle, MatrixDiagonal diagonal, int size, Array2D<Complex<A>> matrix, out A reciprocalCondition, Array1D<Complex<A>> work, Array1D<A> realWork, out int info)
		{
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero;
            A one = Operations<A>.One;
            A two = Operations<A>.FromInt32(2);
            A half = Operations<A>.Divide(Operations<A>.One, Operations<A>.FromInt32(2));
			reciprocalCondition = zero;
			info = 0;
			var normIn = MatrixNorm.OneNorm;
			var inverseNorm = zero;
			var scale = zero;
			var savedState = new Array1D<int>(3);
			var leadingDimension = matrix.LeadingDimension;

			Func<Complex<A>, A> absoluteValue = Cabs1;
			var upper = triangle == MatrixTriangle.Upper;
			var oneNorm = norm == MatrixNorm.OneNorm || norm == MatrixNorm.OneNorm;
			var nonUnit = diagonal == MatrixDiagonal.NonUnitDiagonal;
			if (!(oneNorm || norm == MatrixNorm.InfinityNorm))
				info = -1;
			else if (!(upper || triangle == MatrixTriangle.Lower))
				info = -2;
			else if (!(nonUnit || diagonal == MatrixDiagonal.UnitDiagonal))
				info = -3;
			else if (size < 0)
				info = -4;
			else if (leadingDimension < Math.Max(1, size))
				info = -6;

			if (info != 0)
			{
				CoreImplementations<A>.Blas.XERBLA("ZTRCON", -info);
				return;
			}
			if (size == 0)
			{
				reciprocalCondition = one;
				return;
			}
			// The safe minimum is scaled by the order and used as the threshold below which
			// rescaling would overflow.
			var smallNumber = mul(DLAMCH('S'), Operations<A>.FromInt32(Math.Max(1, size)));
			var matrixNorm = ZLANTR(norm, triangle, diagonal, size, size, matrix, realWork);
			// A zero norm, or a NaN one, leaves reciprocalCondition at 0, which marks the matrix
			// as singular.
			if (!(gt(matrixNorm, zero)))
				return;
			var normalKase = oneNorm ? 1 : 2;
			var kase = 0;
			while (true)
			{
				// This is a reverse-communication estimator of the norm of the inverse. Each
				// return asks for a solve with A or A^H on work, and kase = 0 means the estimate
				// is final.
				O(size, work.From(size), work, ref inverseNorm, ref kase, savedState);
				if (kase == 0)
					break;
				// For the 1-norm the estimator first asks for a solve with A (kase 1). For the
				// infinity norm, kase 2 plays the same role.
				if (kase == normalKase)
					O(triangle, TransposeOperation.None, diagonal, normIn, size, matrix, work, out scale, realWork, out info);
				else
					O(triangle, TransposeOperation.ConjugateTranspose, diagonal, normIn, size, matrix, work, out scale, realWork, out info);
				normIn = MatrixNorm.OneNorm;
				if (Operations<A>.NotEqualTo(scale, one))
				{
					var index = CoreImplementations<A>.Blas.AbsoluteMaxIndex(size, work);
					var maxElement = absoluteValue(work[index]);
					// If dividing by scale would overflow, the routine returns with
					// reciprocalCondition still 0. A zero scale is treated the same way.
					if (lt(scale, mul(maxElement, smallNumber)) || Operations<A>.EqualTo(scale, zero))
						return;
					O(size, scale, work);
				}
			}
			if (Operations<A>.NotEqualTo(inverseNorm, zero))
				reciprocalCondition = div(div(one, matrixNorm), inverseNorm);
		}

        /// <summary>
        /// ZLANTR: the max-abs, one, infinity or Frobenius norm of the m by n complex trapezoidal
        /// matrix whose uplo part is stored in a; with a unit diagonal the stored diagonal is not
        /// read. work (m entries) is used for the infinity norm only.
        /// </summary>
        public static A ZLANTR(MatrixNorm norm, MatrixTriangle uplo, MatrixDiagonal diag, int m, int n, Array2D<Complex<A>> a, Array1D<A> work)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero;
            A one = Operations<A>.One;
            A two = Operations<A>.FromInt32(2);
            A half = Operations<A>.Divide(Operations<A>.One, Operations<A>.FromInt32(2));
            A value = zero;
            if (Math.Min(m, n) == 0) return value;
            bool upper = uplo == MatrixTriangle.Upper;
            bool unit = diag == MatrixDiagonal.UnitDiagonal;
            if (norm == MatrixNorm.Maximum || norm == MatrixNorm.OneNorm)
            {
                if (norm == MatrixNorm.Maximum && unit) value = one;
                for (int j = 0; j < n; j++)
                {
                    A sum = unit ? one : zero;
                    int first = upper ? 0 : (unit ? j + 1 : j);
                    int last = upper ? Math.Min(m - 1, unit ? j - 1 : j) : m - 1;
                    for (int i = first; i <= last; i++)
                    {
                        if (norm == MatrixNorm.Maximum)
                            value = MaxOrNaN(value, Complex<A>.Abs(a[i, j]));
                        else
                            sum = add(sum, Complex<A>.Abs(a[i, j]));
                    }
                    if (norm == MatrixNorm.OneNorm)
                        value = MaxOrNaN(value, sum);
                }
            }
            else if (norm == MatrixNorm.InfinityNorm)
            {
                for (int i = 0; i < m; i++)
                    work[i] = unit && i < n ? one : zero;
                for (int j = 0; j < n; j++)
                {
                    int first = upper ? 0 : (unit ? j + 1 : j);
                    int last = upper ? Math.Min(m - 1, unit ? j - 1 : j) : m - 1;
                    for (int i = first; i <= last; i++)
                        work[i] = add(work[i], Complex<A>.Abs(a[i, j]));
                }
                for (int i = 0; i < m; i++)
                    value = MaxOrNaN(value, work[i]);
            }
            else
            {
                A scale = unit ? one : zero;
                A sum = unit ? Operations<A>.FromInt32(Math.Min(m, n)) : one;
                for (int j = 0; j < n; j++)
                {
                    if (upper)
                        Z(Math.Min(m, unit ? j : j + 1), a.Column(j), ref scale, ref sum);
                    else if (unit)
                        Z(m - j - 1, a.ColumnFrom(Math.Min(m - 1, j + 1), j), ref scale, ref sum);
                    else
                        Z(m - j, a.ColumnFrom(j, j), ref scale, ref sum);
                }
                value = mul(scale, Operations<A>.Sqrt(sum));
            }
            return value;
        }
    }
}
