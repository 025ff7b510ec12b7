#pragma warning disable 1591

namespace Extreme
{
	using System;

	using Extreme.Collections;
	using Extreme.Mathematics;
	using static Extreme.Mathematics.LinearAlgebra.Implementation.ManagedLapack;

	internal partial class LapackRoutines
	{
		private static Extreme.Mathematics.Implementation.LinearAlgebraOperations<double, DoubleComplex> CoreLinearAlgebra => CoreImplementations.LinearAlgebra;

		public static void Ztrcon(MatrixNorm norm, MatrixTriangle triangle, MatrixDiagonal diagonal, int size, Array2D<DoubleComplex> matrix, out double reciprocalCondition, Array1D<DoubleComplex> work, Array1D<double> realWork, out int info)
		{
			reciprocalCondition = 0.0;
			info = 0;
			var normIn = MatrixNorm.OneNorm;
			var inverseNorm = 0.0;
			var scale = 0.0;
			var savedState = new Array1D<int>(3);
			var leadingDimension = matrix.LeadingDimension;

			if (ahf == null)
				ahf = Cabs1;
			var absoluteValue = ahf;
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
				CoreLinearAlgebra.XERBLA("ZTRCON", -info);
				return;
			}
			if (size == 0)
			{
				reciprocalCondition = 1.0;
				return;
			}
			// The safe minimum is scaled by the order and used as the threshold below which
			// rescaling would overflow.
			var smallNumber = DLAMCH('S')*Math.Max(1, size);
			var matrixNorm = ZLANTR(norm, triangle, diagonal, size, size, matrix, realWork);
			// A zero norm, or a NaN one, leaves reciprocalCondition at 0, which marks the matrix
			// as singular.
			if (!(matrixNorm > 0.0))
				return;
			var normalKase = oneNorm ? 1 : 2;
			var kase = 0;
			while (true)
			{
				// This is a reverse-communication estimator of the norm of the inverse. Each
				// return asks for a solve with A or A^H on work, and kase = 0 means the estimate
				// is final.
				ZLACN2(size, work.From(size), work, ref inverseNorm, ref kase, savedState);
				if (kase == 0)
					break;
				// For the 1-norm the estimator first asks for a solve with A (kase 1). For the
				// infinity norm, kase 2 plays the same role.
				if (kase == normalKase)
					ZLATRS(triangle, TransposeOperation.None, diagonal, normIn, size, matrix, work, out scale, realWork, out info);
				else
					ZLATRS(triangle, TransposeOperation.ConjugateTranspose, diagonal, normIn, size, matrix, work, out scale, realWork, out info);
				normIn = MatrixNorm.OneNorm;
				if (scale != 1.0)
				{
					var index = CoreLinearAlgebra.AbsoluteMaxIndex(size, work);
					var maxElement = absoluteValue(work[index]);
					// If dividing by scale would overflow, the routine returns with
					// reciprocalCondition still 0. A zero scale is treated the same way.
					if (scale < maxElement * smallNumber || scale == 0.0)
						return;
					ZDRSCL(size, scale, work);
				}
			}
			if (inverseNorm != 0.0)
				reciprocalCondition = 1.0/matrixNorm/inverseNorm;
		}

		public static void Ztrtrs(MatrixTriangle triangle, TransposeOperation transpose, MatrixDiagonal diagonal, int size, int rightHandSides, Array2D<DoubleComplex> matrix, Array2D<DoubleComplex> rightHandSide, out int info)
		{
			info = 0;
			var matrixLeadingDimension = matrix.LeadingDimension;
			var rightHandSideLeadingDimension = rightHandSide.LeadingDimension;
			var nonUnit = diagonal == MatrixDiagonal.NonUnitDiagonal;
			if (!(triangle == MatrixTriangle.Upper || triangle == MatrixTriangle.Lower))
				info = -1;
			else if (!(transpose == TransposeOperation.None || transpose == TransposeOperation.Transpose || transpose == TransposeOperation.ConjugateTranspose))
				info = -2;
			else if (!(nonUnit || diagonal == MatrixDiagonal.UnitDiagonal))
				info = -3;
			else if (size < 0)
				info = -4;
			else if (rightHandSides < 0)
				info = -5;
			else if (matrixLeadingDimension < Math.Max(1, size))
				info = -7;
			else if (rightHandSideLeadingDimension < Math.Max(1, size))
				info = -9;

			if (info != 0)
			{
				CoreLinearAlgebra.XERBLA("ZTRTRS", -info);
				return;
			}
			if (size == 0)
				return;
			if (nonUnit)
			{
				// info doubles as the 1-based index of the diagonal entry being checked. Returning
				// here leaves info equal to the index of the first exact zero, which reports the
				// matrix as singular without solving anything.
				for (info = 1; info <= size; info++)
				{
					if (matrix[info - 1, info - 1] == DoubleComplex.Zero)
						return;
				}
			}
			// This reset matters because the zero-diagonal scan above leaves info at size + 1 when
			// no zero is found.
			info = 0;
			CoreLinearAlgebra.TriangularSolveInPlace(MatrixOperationSide.Left, triangle, transpose, diagonal, size, rightHandSides, DoubleComplex.One, matrix, rightHandSide);
		}

		public static void O(MatrixNorm norm, MatrixTriangle triangle, MatrixDiagonal diagonal, int size, int bandwidth, Array2D<DoubleComplex> matrix, out double reciprocalCondition, Array1D<DoubleComplex> work, Array1D<double> realWork, out int info)
		{
			reciprocalCondition = 0.0;
			info = 0;
			var normIn = MatrixNorm.OneNorm;
			var inverseNorm = 0.0;
			var scale = 0.0;
			var savedState = new Array1D<int>(3);
			var leadingDimension = matrix.LeadingDimension;

			if (ahg == null)
				ahg = Cabs1;
			var absoluteValue = ahg;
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
			else if (bandwidth < 0)
				info = -5;
			else if (leadingDimension < bandwidth + 1)
				info = -7;

			if (info != 0)
			{
				CoreLinearAlgebra.XERBLA("ZTBCON", -info);
				return;
			}
			if (size == 0)
			{
				reciprocalCondition = 1.0;
				return;
			}
			var smallNumber = DLAMCH('S')*Math.Max(size, 1);
			var matrixNorm = ZLANTB(norm, triangle, diagonal, size, bandwidth, matrix, realWork);
			if (!(matrixNorm > 0.0))
				return;
			var normalKase = oneNorm ? 1 : 2;
			var kase = 0;
			while (true)
			{
				// This follows the same reverse-communication scheme as the dense estimator, with
				// banded solves.
				ZLACN2(size, work.From(size), work, ref inverseNorm, ref kase, savedState);
				if (kase == 0)
					break;
				if (kase == normalKase)
					ZLATBS(triangle, TransposeOperation.None, diagonal, normIn, size, bandwidth, matrix, work, out scale, realWork, out info);
				else
					ZLATBS(triangle, TransposeOperation.ConjugateTranspose, diagonal, normIn, size, bandwidth, matrix, work, out scale, realWork, out info);
				normIn = MatrixNorm.OneNorm;
				if (scale != 1.0)
				{
					var index = CoreLinearAlgebra.AbsoluteMaxIndex(size, work);
					var maxElement = absoluteValue(work[index]);
					if (scale < maxElement * smallNumber || scale == 0.0)
						return;
					ZDRSCL(size, scale, work);
				}
			}
			if (inverseNorm != 0.0)
				reciprocalCondition = 1.0/matrixNorm/inverseNorm;
		}

		public static void O(MatrixTriangle triangle, TransposeOperation transpose, MatrixDiagonal diagonal, int size, int bandwidth, int rightHandSides, Array2D<DoubleComplex> matrix, Array2D<DoubleComplex> rightHandSide, out int info)
		{
			info = 0;
			var matrixLeadingDimension = matrix.LeadingDimension;
			var rightHandSideLeadingDimension = rightHandSide.LeadingDimension;
			var nonUnit = diagonal == MatrixDiagonal.NonUnitDiagonal;
			var upper = triangle == MatrixTriangle.Upper;
			if (!(upper || triangle == MatrixTriangle.Lower))
				info = -1;
			else if (!(transpose == TransposeOperation.None || transpose == TransposeOperation.Transpose || transpose == TransposeOperation.ConjugateTranspose))
				info = -2;
			else if (!(nonUnit || diagonal == MatrixDiagonal.UnitDiagonal))
				info = -3;
			else if (size < 0)
				info = -4;
			else if (bandwidth < 0)
				info = -5;
			else if (rightHandSides < 0)
				info = -6;
			else if (matrixLeadingDimension < bandwidth + 1)
				info = -8;
			else if (rightHandSideLeadingDimension < Math.Max(1, size))
				info = -10;

			if (info != 0)
			{
				CoreLinearAlgebra.XERBLA("ZTBTRS", -info);
				return;
			}
			if (size == 0)
				return;
			if (nonUnit)
			{
				// In band storage the diagonal sits in the last stored row for an upper matrix and
				// in the first row for a lower one. With bandwidth 2 and upper storage, for
				// example, the diagonal is row 2.
				var diagonalRow = upper ? bandwidth : 0;
				for (info = 1; info <= size; info++)
				{
					// Each column holds its own diagonal entry, so the column index walks along
					// the diagonal.
					if (matrix[diagonalRow, info - 1] == DoubleComplex.Zero)
						return;
				}
			}
			info = 0;
			// The banded solver handles one right-hand side at a time, so each column is solved
			// separately.
			for (var column = 0; column < rightHandSides; column++)
				CoreLinearAlgebra.BandTriangularSolveInPlace(triangle, transpose, diagonal, size, bandwidth, matrix, rightHandSide.Column(column));
		}

		public static void O(MatrixOperationSide side, TransposeOperation transpose, int rows, int columns, int reflectors, Array2D<DoubleComplex> matrix, Array1D<DoubleComplex> tau, Array2D<DoubleComplex> target, Array1D<DoubleComplex> work, out int info)
		{
			info = 0;
			var matrixLeadingDimension = matrix.LeadingDimension;
			var targetLeadingDimension = target.LeadingDimension;
			var left = side == MatrixOperationSide.Left;
			var noTranspose = transpose == TransposeOperation.None;
			var order = left ? rows : columns;
			if (!(left || side == MatrixOperationSide.Right))
				info = -1;
			else if (!(noTranspose || transpose == TransposeOperation.ConjugateTranspose))
				info = -2;
			else if (rows < 0)
				info = -3;
			else if (columns < 0)
				info = -4;
			else if (!(reflectors >= 0 && !(reflectors > order)))
				info = -5;
			else if (matrixLeadingDimension < Math.Max(1, order))
				info = -7;
			else if (targetLeadingDimension < Math.Max(1, rows))
				info = -10;

			if (info != 0)
			{
				CoreLinearAlgebra.XERBLA("ZUNM2R", -info);
				return;
			}
			// Any empty dimension leaves the target unchanged.
			if (rows == 0 || columns == 0 || reflectors == 0)
				return;

			int first, last, step;
			// Q is H1·H2·…·Hk. Applying Q^H from the left or Q from the right takes the reflectors
			// in forward order, and the other two cases take them in reverse.
			if (left && !noTranspose || !left && noTranspose)
			{
				first = 1;
				last = reflectors;
				step = 1;
			}
			else
			{
				first = reflectors;
				last = 1;
				step = -1;
			}
			var rowCount = 0;
			var columnCount = 0;
			var rowOffset = 0;
			var columnOffset = 0;
			if (left)
				columnCount = columns;
			else
				rowCount = rows;

			for (var index = first - 1; step > 0 ? index <= last - 1 : index >= last - 1; index += step)
			{
				if (left)
				{
					rowCount = rows - index;
					rowOffset = index;
				}
				else
				{
					columnCount = columns - index;
					columnOffset = index;
				}
				var factor = noTranspose ? tau[index] : DoubleComplex.Conjugate(tau[index]);
				var diagonalElement = matrix[index, index];
				// The reflector's leading element is implicitly one, but that slot holds an R
				// entry. It is overwritten for the apply and restored right after, so the caller's
				// factor comes back intact.
				matrix[index, index] = DoubleComplex.One;
				ZLARF(side, rowCount, columnCount, matrix.ColumnFrom(index, index), factor, target.From(rowOffset, columnOffset), work);
				matrix[index, index] = diagonalElement;
			}
		}

		public static void Zunmqr(MatrixOperationSide side, TransposeOperation transpose, int rows, int columns, int reflectors, Array2D<DoubleComplex> matrix, Array1D<DoubleComplex> tau, Array2D<DoubleComplex> target, Array1D<DoubleComplex> work, int workLength, out int info)
		{
			info = 0;
			var blockSize = 0;
			var workSize = 0;
			// The triangular factor holds one block of reflectors, which is why the block size is
			// capped at 64 below.
			var triangularFactor = new Array2D<DoubleComplex>(65, 64);
			var matrixLeadingDimension = matrix.LeadingDimension;
			var targetLeadingDimension = target.LeadingDimension;
			var left = side == MatrixOperationSide.Left;
			var noTranspose = transpose == TransposeOperation.None;
			// A work length of -1 asks only for the optimal size, which is returned in work[0]
			// without touching the matrices.
			var workQuery = workLength == -1;
			int order, workOrder;
			if (left)
			{
				order = rows;
				workOrder = columns;
			}
			else
			{
				order = columns;
				workOrder = rows;
			}
			if (!(left || side == MatrixOperationSide.Right))
				info = -1;
			else if (!(noTranspose || transpose == TransposeOperation.ConjugateTranspose))
				info = -2;
			else if (rows < 0)
				info = -3;
			else if (columns < 0)
				info = -4;
			else if (!(reflectors >= 0 && !(reflectors > order)))
				info = -5;
			else if (matrixLeadingDimension < Math.Max(1, order))
				info = -7;
			else if (targetLeadingDimension < Math.Max(1, rows))
				info = -10;
			else if (!(workLength >= Math.Max(1, workOrder) || workQuery))
				info = -12;

			if (info == 0)
			{
				// The size is capped at 64 so that a block always fits the fixed triangular
				// factor.
				blockSize = Math.Min(64, Ilaenv(1, "ZUNMQR", Extreme.Mathematics.LinearAlgebra.Implementation.ManagedLapack.ToLapackChar(side).ToString() + Extreme.Mathematics.LinearAlgebra.Implementation.ManagedLapack.ToLapackChar(transpose).ToString(), rows, columns, reflectors, -1));
				workSize = Math.Max(1, workOrder)*blockSize;
				// The optimal work length is reported even when the call is only a size query.
				work[0] = new DoubleComplex(workSize);
			}
			if (info != 0)
			{
				CoreLinearAlgebra.XERBLA("ZUNMQR", -info);
				return;
			}
			if (workQuery)
				return;
			if (rows == 0 || columns == 0 || reflectors == 0)
			{
				work[0] = new DoubleComplex(1.0);
				return;
			}

			var minimumBlockSize = 2;
			var workLeadingDimension = workOrder;
			if (blockSize > 1 && blockSize < reflectors)
			{
				// When the supplied work cannot hold workOrder × blockSize, the block size shrinks
				// to what fits. If it drops below the minimum, the unblocked routine takes over.
				if (workLength < workOrder*blockSize)
				{
					blockSize = workLength/workLeadingDimension;
					minimumBlockSize = Math.Max(2, Ilaenv(2, "ZUNMQR", Extreme.Mathematics.LinearAlgebra.Implementation.ManagedLapack.ToLapackChar(side).ToString() + Extreme.Mathematics.LinearAlgebra.Implementation.ManagedLapack.ToLapackChar(transpose).ToString(), rows, columns, reflectors, -1));
				}
			}

			// Blocking gains nothing when one block would already cover every reflector.
			if (blockSize < minimumBlockSize || blockSize >= reflectors)
			{
				int unblockedInfo;
				O(side, transpose, rows, columns, reflectors, matrix, tau, target, work, out unblockedInfo);
			}
			else
			{
				int first, last, step;
				if (left && !noTranspose || !left && noTranspose)
				{
					first = 1;
					last = reflectors;
					step = blockSize;
				}
				else
				{
					// The backward pass starts at the 1-based start of the last, possibly partial,
					// block. With 10 reflectors and block size 4, this gives (9/4)*4 + 1 = 9, so
					// the blocks start at 9, 5 and 1.
					first = (reflectors - 1)/blockSize*blockSize + 1;
					last = 1;
					step = -blockSize;
				}
				var rowCount = 0;
				var columnCount = 0;
				var rowOffset = 0;
				var columnOffset = 0;
				if (left)
					columnCount = columns;
				else
					rowCount = rows;

				for (var index = first - 1; step > 0 ? index <= last - 1 : index >= last - 1; index += step)
				{
					// The final block may hold fewer reflectors than blockSize.
					var currentBlockSize = Math.Min(blockSize, reflectors - index);
					ZLARFT('F', 'C', order - index, currentBlockSize, matrix.From(index, index), tau.From(index), triangularFactor);
					if (left)
					{
						rowCount = rows - index;
						rowOffset = index;
					}
					else
					{
						columnCount = columns - index;
						columnOffset = index;
					}
					ZLARFB(side, transpose, 'F', 'C', rowCount, columnCount, currentBlockSize, matrix.From(index, index), triangularFactor, target.From(rowOffset, columnOffset), work.AsArray2DFrom(0, workLeadingDimension));
				}
			}
			// work served as scratch during the update, so the optimal size is written back at the
			// end.
			work[0] = new DoubleComplex(workSize);
		}

		public static void V(MatrixOperationSide side, TransposeOperation transpose, int rows, int columns, int low, int high, Array2D<DoubleComplex> matrix, Array1D<DoubleComplex> tau, Array2D<DoubleComplex> target, Array1D<DoubleComplex> work, int workLength, out int info)
		{
			info = 0;
			var workSize = 0;
			var matrixLeadingDimension = matrix.LeadingDimension;
			var targetLeadingDimension = target.LeadingDimension;
			// The Hessenberg reflectors act only on rows and columns low+1..high (1-based), so
			// there are high - low of them.
			var reflectorCount = high - low;
			var left = side == MatrixOperationSide.Left;
			var workQuery = workLength == -1;
			int order, workOrder;
			if (left)
			{
				order = rows;
				workOrder = columns;
			}
			else
			{
				order = columns;
				workOrder = rows;
			}
			if (!(left || side == MatrixOperationSide.Right))
				info = -1;
			else if (!(transpose == TransposeOperation.None || transpose == TransposeOperation.ConjugateTranspose))
				info = -2;
			else if (rows < 0)
				info = -3;
			else if (columns < 0)
				info = -4;
			else if (!(low >= 1 && !(low > Math.Max(1, order))))
				info = -5;
			else if (!(high >= Math.Min(low, order) && !(high > order)))
				info = -6;
			else if (matrixLeadingDimension < Math.Max(1, order))
				info = -8;
			else if (targetLeadingDimension < Math.Max(1, rows))
				info = -11;
			else if (!(workLength >= Math.Max(1, workOrder) || workQuery))
				info = -13;

			if (info == 0)
			{
				int blockSize;
				if (left)
					blockSize = Ilaenv(1, "ZUNMQR", Extreme.Mathematics.LinearAlgebra.Implementation.ManagedLapack.ToLapackChar(side).ToString() + Extreme.Mathematics.LinearAlgebra.Implementation.ManagedLapack.ToLapackChar(transpose).ToString(), reflectorCount, columns, reflectorCount, -1);
				else
					blockSize = Ilaenv(1, "ZUNMQR", Extreme.Mathematics.LinearAlgebra.Implementation.ManagedLapack.ToLapackChar(side).ToString() + Extreme.Mathematics.LinearAlgebra.Implementation.ManagedLapack.ToLapackChar(transpose).ToString(), rows, reflectorCount, reflectorCount, -1);
				workSize = Math.Max(1, workOrder)*blockSize;
				work[0] = new DoubleComplex(workSize);
			}
			if (info != 0)
			{
				CoreLinearAlgebra.XERBLA("ZUNMHR", -info);
				return;
			}
			if (workQuery)
				return;
			if (rows == 0 || columns == 0 || reflectorCount == 0)
			{
				work[0] = new DoubleComplex(1.0);
				return;
			}

			int rowCount, columnCount, rowOffset, columnOffset;
			if (left)
			{
				rowCount = reflectorCount;
				columnCount = columns;
				rowOffset = low;
				columnOffset = 0;
			}
			else
			{
				rowCount = rows;
				columnCount = reflectorCount;
				rowOffset = 0;
				columnOffset = low;
			}
			int qrInfo;
			// Reflector i is stored below the subdiagonal of column i. The block starting at row
			// low, column low - 1 (0-based) is therefore a QR-style reflector array, and the
			// target is offset so that only the affected rows or columns change.
			Zunmqr(side, transpose, rowCount, columnCount, reflectorCount, matrix.From(low, low - 1), tau.From(low - 1), target.From(rowOffset, columnOffset), work, workLength, out qrInfo);
			// The reported size is restored here, because the inner call overwrote work[0].
			work[0] = new DoubleComplex(workSize);
		}

		public static void AB(int rows, int columns, int reflectors, Array2D<DoubleComplex> matrix, Array1D<DoubleComplex> tau, Array1D<DoubleComplex> work, out int info)
		{
			info = 0;
			var leadingDimension = matrix.LeadingDimension;
			if (rows < 0)
				info = -1;
			else if (!(columns >= 0 && !(columns > rows)))
				info = -2;
			else if (!(reflectors >= 0 && !(reflectors > columns)))
				info = -3;
			else if (leadingDimension < Math.Max(1, rows))
				info = -5;

			if (info != 0)
			{
				CoreLinearAlgebra.XERBLA("ZUNG2R", -info);
				return;
			}
			// With no columns requested, there is nothing to build.
			if (!(columns > 0))
				return;

			// Columns past the stored reflectors start as unit vectors, so Q's trailing columns
			// begin as identity columns before the reflectors are applied.
			for (var column = reflectors; column < columns; column++)
			{
				ArrayKernels.O(rows, DoubleComplex.Zero, matrix.Column(column));
				matrix[column, column] = DoubleComplex.One;
			}

			// Going backward, each reflector only touches columns to its right that are already
			// formed, so Q is built in place.
			for (var index = reflectors - 1; index >= 0; index--)
			{
				var currentColumn = matrix.Column(index);
				if (index + 1 < columns)
				{
					matrix[index, index] = DoubleComplex.One;
					// The unit leading element is written into the diagonal before the apply. That
					// slot is then overwritten at the end of the step.
					ZLARF(MatrixOperationSide.Left, rows - index, columns - index - 1, matrix.ColumnFrom(index, index), tau[index], matrix.From(index, index + 1), work);
				}
				if (index + 1 < rows)
					CoreLinearAlgebra.MultiplyInPlace(rows - index - 1, -tau[index], matrix.ColumnFrom(index + 1, index));
				// Column index of H applied to the unit vector e_index gives 1 - tau on the
				// diagonal and -tau·v below it.
				matrix[index, index] = Extreme.Mathematics.Generic.DoubleComplexOperations.Subtract(DoubleComplex.One, tau[index]);
				// Rows above the diagonal in this column are zero in Q.
				ArrayKernels.O(index, DoubleComplex.Zero, currentColumn);
			}
		}
	}
}
#pragma warning restore 1591
