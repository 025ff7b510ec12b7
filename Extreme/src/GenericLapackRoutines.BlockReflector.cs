using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme
{
    partial class GenericLapackRoutines<A>
    {
		/// <summary>
		/// Applies the block reflector H = I - V T V' (or its transpose) to C in place, where ap
		/// holds V, b holds the k-by-k triangular factor T, cp holds C and dp is a work array W
		/// with at least r rows and k columns. storage 'C' means the reflector vectors are the
		/// columns of ap, 'R' means they are its rows. direction 'F' means T is upper triangular,
		/// any other value makes it lower triangular. All four arrays are only read through their
		/// own indexers and views, so the leading dimensions are never passed on.
		/// </summary>
		public static void V(MatrixOperationSide side, TransposeOperation transposeA, char direction, char storage, int m, int n, int k, Extreme.Collections.Array2D<A> ap, Extreme.Collections.Array2D<A> b, Extreme.Collections.Array2D<A> cp, Extreme.Collections.Array2D<A> dp)
		{
			TransposeOperation transposeE = TransposeOperation.None;
			int i = 0;
			int j = 0;
			int l = 0;
			int r = 0;
			int s = 0;
			int asize = ap.LeadingDimension;
			int bsize = b.LeadingDimension;
			int csize = cp.LeadingDimension;
			int dsize = dp.LeadingDimension;

			// An empty C needs no work, so nothing is touched when m or n is zero. When k is zero
			// every loop below is empty and each BLAS call gets a zero dimension.
			if (m > 0 && n > 0)
            {

                // From the left the product is formed as W := C' V, then W := W T' (or W T), then
                // C := C - V W'. The side of T that W is multiplied by is transposed relative to
                // the request, so the flag is flipped here. The right side uses W := C V, then W
                // := W T (or W T'), so transposeA is passed there unchanged.
                if (transposeA == TransposeOperation.None)
                    transposeE = TransposeOperation.Transpose;
                else
                    transposeE = TransposeOperation.None;

                if (storage == 'C')
                {
                    if (direction == 'F')
                    {
                        if (side == MatrixOperationSide.Left)
                        {
                            // Only the first l rows of V and C take part in the update, and l is
                            // never below k, so the unit triangle in the top k rows is always
                            // covered.
                            l = Math.Max(k, O(m, k, ap));
                            r = V(l, n, cp);
                            for (j = 0; j < k; j++)
                            {
                                // W starts as the transpose of the first k rows of C. Row j of C
                                // becomes column j of W, and each copy moves r entries.
                                CoreImplementations<A>.Blas.Copy(r, cp.Row(j), dp.Column(j));
                            }
                            // The top k-by-k block of V is unit lower triangular. Its diagonal and
                            // upper part in ap are never read, so they may hold other data such as
                            // R from a QR factorization.
                            CoreImplementations<A>.Blas.TriangularMultiplyInPlace(MatrixOperationSide.Right, MatrixTriangle.Lower,
                                TransposeOperation.None, MatrixDiagonal.UnitDiagonal, r, k, Operations<A>.One, ap, dp);
                            // The rectangular part of V below row k adds C2' V2 to W. It is
                            // skipped when l equals k, because that block is empty.
                            if (l > k) CoreImplementations<A>.Blas.MultiplyAndAddInPlace(TransposeOperation.Transpose,
                                TransposeOperation.None, r, k, l - k, Operations<A>.One, cp.From(k, 0), ap.From(k, 0), Operations<A>.One, dp);
                            // This step has to come after W = C' V is complete and before C is
                            // updated, because T mixes every column of W.
                            CoreImplementations<A>.Blas.TriangularMultiplyInPlace(MatrixOperationSide.Right, MatrixTriangle.Upper,
                                transposeE, MatrixDiagonal.NonUnitDiagonal, r, k, Operations<A>.One, b, dp);
                            // C2 is updated before W is multiplied by V1', because the
                            // multiplication below overwrites W in place and V2 needs the
                            // unmultiplied W.
                            if (l > k) CoreImplementations<A>.Blas.MultiplyAndAddInPlace(TransposeOperation.None,
                                TransposeOperation.Transpose, l - k, r, k, Operations<A>.Negate(Operations<A>.One), ap.From(k, 0), dp, Operations<A>.One, cp.From(k, 0));
                            // After this step W holds (V1 W')', so the subtraction below finishes
                            // C1 := C1 - V1 W'.
                            CoreImplementations<A>.Blas.TriangularMultiplyInPlace(MatrixOperationSide.Right, MatrixTriangle.Lower,
                                TransposeOperation.Transpose, MatrixDiagonal.UnitDiagonal, r, k, Operations<A>.One, ap, dp);

                            // Row j of C holds the transposed column j of W, which is why a row of
                            // cp is paired with a column of dp.
                            for (j = 0; j < k; j++)
                            {
                                var aj = cp.Row(j);
                                var bj = dp.Column(j);
                                for (i = 0; i < r; i++)
                                {
									aj[i] = Operations<A>.Subtract(aj[i], bj[i]);
                                }
                            }
                        }
                        else if (side == MatrixOperationSide.Right)
                        {
                            // Right side: l counts the columns of C that are touched. Columns from
                            // l onward are left unchanged.
                            l = Math.Max(k, O(n, k, ap));
                            r = O(m, l, cp);
                            for (j = 0; j < k; j++)
                            {
                                // W starts as the first k columns of C, which need no transpose on
                                // this side.
                                CoreImplementations<A>.Blas.Copy(r, cp.Column(j), dp.Column(j));
                            }
                            CoreImplementations<A>.Blas.TriangularMultiplyInPlace(MatrixOperationSide.Right, MatrixTriangle.Lower,
                                TransposeOperation.None, MatrixDiagonal.UnitDiagonal, r, k, Operations<A>.One, ap, dp);
                            if (l > k) CoreImplementations<A>.Blas.MultiplyAndAddInPlace(TransposeOperation.None,
                                TransposeOperation.None, r, k, l - k, Operations<A>.One, cp.From(0, k), ap.From(k, 0), Operations<A>.One, dp);
                            // transposeA is passed as given. The triangle of T is still Upper for
                            // forward direction.
                            CoreImplementations<A>.Blas.TriangularMultiplyInPlace(MatrixOperationSide.Right, MatrixTriangle.Upper,
                                transposeA, MatrixDiagonal.NonUnitDiagonal, r, k, Operations<A>.One, b, dp);
                            // W is used untransposed against V2', so C2 := C2 - W V2'.
                            if (l > k) CoreImplementations<A>.Blas.MultiplyAndAddInPlace(TransposeOperation.None,
                                TransposeOperation.Transpose, r, l - k, k, Operations<A>.Negate(Operations<A>.One), dp, ap.From(k, 0), Operations<A>.One, cp.From(0, k));
                            CoreImplementations<A>.Blas.TriangularMultiplyInPlace(MatrixOperationSide.Right, MatrixTriangle.Lower,
                                TransposeOperation.Transpose, MatrixDiagonal.UnitDiagonal, r, k, Operations<A>.One, ap, dp);

                            for (j = 0; j < k; j++)
                            {
                                var aj = cp.Column(j);
                                var bj = dp.Column(j);
                                for (i = 0; i < r; i++)
                                {
									aj[i] = Operations<A>.Subtract(aj[i], bj[i]);
                                }
                            }
                        }

						
                    }
                    else
                    {

                        // Backward direction: the unit triangle of V sits in its last k rows,
                        // starting at row m - k. That triangle is upper, and T is lower.
                        if (side == MatrixOperationSide.Left)
                        {
                            r = V(m, n, cp);
                            for (j = 0; j < k; j++)
                            {
                                // Example: with m = 5 and k = 2, rows 3 and 4 of C are copied into
                                // columns 0 and 1 of W.
                                CoreImplementations<A>.Blas.Copy(r, cp.Row(m - k + j), dp.Column(j));
                            }
                            CoreImplementations<A>.Blas.TriangularMultiplyInPlace(MatrixOperationSide.Right, MatrixTriangle.Upper,
                                TransposeOperation.None, MatrixDiagonal.UnitDiagonal, r, k, Operations<A>.One, ap.From(m - k, 0), dp);
                            // Here the full rectangular part is the first m - k rows of V, so it
                            // starts at row 0 of ap and cp and no offset is needed.
                            if (m > k) CoreImplementations<A>.Blas.MultiplyAndAddInPlace(TransposeOperation.Transpose,
                                TransposeOperation.None, r, k, m - k, Operations<A>.One, cp, ap, Operations<A>.One, dp);
                            CoreImplementations<A>.Blas.TriangularMultiplyInPlace(MatrixOperationSide.Right, MatrixTriangle.Lower,
                                transposeE, MatrixDiagonal.NonUnitDiagonal, r, k, Operations<A>.One, b, dp);
                            if (m > k) CoreImplementations<A>.Blas.MultiplyAndAddInPlace(TransposeOperation.None,
                                TransposeOperation.Transpose, m - k, r, k, Operations<A>.Negate(Operations<A>.One), ap, dp, Operations<A>.One, cp);
                            CoreImplementations<A>.Blas.TriangularMultiplyInPlace(MatrixOperationSide.Right, MatrixTriangle.Upper,
                                TransposeOperation.Transpose, MatrixDiagonal.UnitDiagonal, r, k, Operations<A>.One, ap.From(m - k, 0), dp);

                            for (j = 0; j < k; j++)
                            {
                                var bj = dp.Column(j);
                                for (i = 0; i < r; i++)
                                {
                                    // Only the last k rows of C still need the triangle's
                                    // contribution. Rows 0 to m-k-1 were already updated by the
                                    // GEMM above.
                                    cp[m - k + j, i] = Operations<A>.Subtract(cp[m - k + j, i], bj[i]);
                                }
                            }
                        }
                        else if (side == MatrixOperationSide.Right)
                        {
                            // Backward, right side: the last k columns of C match the unit
                            // triangle starting at row n - k of V.
                            r = O(m, n, cp);
                            for (j = 0; j < k; j++)
                            {
                                CoreImplementations<A>.Blas.Copy(r, cp.Column(n - k + j), dp.Column(j));
                            }
                            CoreImplementations<A>.Blas.TriangularMultiplyInPlace(MatrixOperationSide.Right, MatrixTriangle.Upper,
                                TransposeOperation.None, MatrixDiagonal.UnitDiagonal, r, k, Operations<A>.One, ap.From(n - k, 0), dp);
                            if (n > k) CoreImplementations<A>.Blas.MultiplyAndAddInPlace(TransposeOperation.None,
                                TransposeOperation.None, r, k, n - k, Operations<A>.One, cp, ap, Operations<A>.One, dp);
                            CoreImplementations<A>.Blas.TriangularMultiplyInPlace(MatrixOperationSide.Right, MatrixTriangle.Lower,
                                transposeA, MatrixDiagonal.NonUnitDiagonal, r, k, Operations<A>.One, b, dp);
                            if (n > k) CoreImplementations<A>.Blas.MultiplyAndAddInPlace(TransposeOperation.None,
                                TransposeOperation.Transpose, r, n - k, k, Operations<A>.Negate(Operations<A>.One), dp, ap, Operations<A>.One, cp);
                            CoreImplementations<A>.Blas.TriangularMultiplyInPlace(MatrixOperationSide.Right, MatrixTriangle.Upper,
                                TransposeOperation.Transpose, MatrixDiagonal.UnitDiagonal, r, k, Operations<A>.One, ap.From(n - k, 0), dp);

                            for (j = 0; j < k; j++)
                            {
                                var bj = dp.Column(j);
                                for (i = 0; i < r; i++)
                                {
                                    // Example: with n = 6 and k = 2, columns 4 and 5 of C receive
                                    // the final subtraction.
                                    cp[i, n - k + j] = Operations<A>.Subtract(cp[i, n - k + j], bj[i]);
                                }
                            }
                        }
                    }
                }
                else
                {
                    // Row storage holds V' in ap, so each triangle and transpose flag is mirrored
                    // from the column case. The unit triangle is read as Upper with Transpose, and
                    // the rectangular blocks are taken from columns k onward through From(0, k).
                    if (storage == 'R')
                    {
                        // Any storage value other than 'C' or 'R' skips all work and leaves C
                        // unchanged.
                        if (direction == 'F')
                        {
                            if (side == MatrixOperationSide.Left)
                            {
                                l = Math.Max(k, V(k, m, ap));
                                r = V(l, n, cp);
                                for (j = 0; j < k; j++)
                                {
                                    CoreImplementations<A>.Blas.Copy(r, cp.Row(j), dp.Column(j));
                                }

                                CoreImplementations<A>.Blas.TriangularMultiplyInPlace(MatrixOperationSide.Right, MatrixTriangle.Upper,
                                                TransposeOperation.Transpose, MatrixDiagonal.UnitDiagonal, r, k, Operations<A>.One, ap, dp);
                                // Both operands are transposed because cp holds C2 row-wise and ap
                                // holds V2' in columns k onward.
                                if (l > k) CoreImplementations<A>.Blas.MultiplyAndAddInPlace(TransposeOperation.Transpose,
                                                TransposeOperation.Transpose, r, k, l - k, Operations<A>.One, cp.From(k, 0), ap.From(0, k), Operations<A>.One, dp);
                                CoreImplementations<A>.Blas.TriangularMultiplyInPlace(MatrixOperationSide.Right, MatrixTriangle.Upper,
                                                transposeE, MatrixDiagonal.NonUnitDiagonal, r, k, Operations<A>.One, b, dp);
                                // This forms C2 := C2 - V2 W' with V2 = (ap columns k onward)'.
                                if (l > k) CoreImplementations<A>.Blas.MultiplyAndAddInPlace(TransposeOperation.Transpose,
                                                TransposeOperation.Transpose, l - k, r, k, Operations<A>.Negate(Operations<A>.One), ap.From(0, k), dp, Operations<A>.One, cp.From(k, 0));
                                // Multiplying by the upper factor untransposed is the same as
                                // multiplying by V1' when V is stored row-wise.
                                CoreImplementations<A>.Blas.TriangularMultiplyInPlace(MatrixOperationSide.Right, MatrixTriangle.Upper,
                                                TransposeOperation.None, MatrixDiagonal.UnitDiagonal, r, k, Operations<A>.One, ap, dp);

                                for (j = 0; j < k; j++)
                                {
                                    var aj = cp.Row(j);
                                    var bj = dp.Column(j);
                                    for (i = 0; i < r; i++)
                                    {
										aj[i] = Operations<A>.Subtract(aj[i], bj[i]);
                                    }
                                }
                            }
                            else if (side == MatrixOperationSide.Right)
                            {
                                l = Math.Max(k, V(k, n, ap));
                                r = O(m, l, cp);
                                for (j = 0; j < k; j++)
                                {
                                    CoreImplementations<A>.Blas.Copy(r, cp.Column(j), dp.Column(j));
                                }
                                CoreImplementations<A>.Blas.TriangularMultiplyInPlace(MatrixOperationSide.Right, MatrixTriangle.Upper,
                                                TransposeOperation.Transpose, MatrixDiagonal.UnitDiagonal, r, k, Operations<A>.One, ap, dp);
                                if (l > k) CoreImplementations<A>.Blas.MultiplyAndAddInPlace(TransposeOperation.None,
                                                TransposeOperation.Transpose, r, k, l - k, Operations<A>.One, cp.From(0, k), ap.From(0, k), Operations<A>.One, dp);
                                CoreImplementations<A>.Blas.TriangularMultiplyInPlace(MatrixOperationSide.Right, MatrixTriangle.Upper,
                                                transposeA, MatrixDiagonal.NonUnitDiagonal, r, k, Operations<A>.One, b, dp);
                                if (l > k) CoreImplementations<A>.Blas.MultiplyAndAddInPlace(TransposeOperation.None,
                                                TransposeOperation.None, r, l - k, k, Operations<A>.Negate(Operations<A>.One), dp, ap.From(0, k), Operations<A>.One, cp.From(0, k));
                                CoreImplementations<A>.Blas.TriangularMultiplyInPlace(MatrixOperationSide.Right, MatrixTriangle.Upper,
                                                TransposeOperation.None, MatrixDiagonal.UnitDiagonal, r, k, Operations<A>.One, ap, dp);

                                for (j = 0; j < k; j++)
                                {
                                    var aj = cp.Column(j);
                                    var bj = dp.Column(j);
                                    for (i = 0; i < r; i++)
                                    {
                                        aj[i] = Operations<A>.Subtract(aj[i], bj[i]);
                                    }
                                }
                                
                            }
                        }
                        else
                        {
                            // Backward with row storage: the unit triangle of V' is lower and
                            // begins at column m - k of ap.
                            if (side == MatrixOperationSide.Left)
                            {
                                r = V(m, n, cp);
                                for (j = 0; j < k; j++)
                                {
                                    CoreImplementations<A>.Blas.Copy(r, cp.Row(m - k + j), dp.Column(j));
                                }
                                // The triangle is taken from column m - k of ap, not from a row
                                // offset as in column storage.
                                CoreImplementations<A>.Blas.TriangularMultiplyInPlace(MatrixOperationSide.Right, MatrixTriangle.Lower,
                                                TransposeOperation.Transpose, MatrixDiagonal.UnitDiagonal, r, k, Operations<A>.One, ap.From(0, m - k), dp);
                                if (m > k) CoreImplementations<A>.Blas.MultiplyAndAddInPlace(TransposeOperation.Transpose,
                                                TransposeOperation.Transpose, r, k, m - k, Operations<A>.One, cp, ap, Operations<A>.One, dp);
                                CoreImplementations<A>.Blas.TriangularMultiplyInPlace(MatrixOperationSide.Right, MatrixTriangle.Lower, transposeE, MatrixDiagonal.NonUnitDiagonal, r, k, Operations<A>.One, b, dp);
                                if (m > k) CoreImplementations<A>.Blas.MultiplyAndAddInPlace(TransposeOperation.Transpose,
                                                TransposeOperation.Transpose, m - k, r, k, Operations<A>.Negate(Operations<A>.One), ap, dp, Operations<A>.One, cp);
                                CoreImplementations<A>.Blas.TriangularMultiplyInPlace(MatrixOperationSide.Right, MatrixTriangle.Lower,
                                                TransposeOperation.None, MatrixDiagonal.UnitDiagonal, r, k, Operations<A>.One, ap.From(0, m - k), dp);

                                for (j = 0; j < k; j++)
                                {
                                    var bj = dp.Column(j);
                                    for (i = 0; i < r; i++)
                                    {
                                        cp[m - k + j, i] = Operations<A>.Subtract(cp[m - k + j, i], bj[i]);
                                    }
                                }
                            }
                            else if (side == MatrixOperationSide.Right)
                            {

                                // The last k columns of C correspond to columns n - k onward of
                                // the rows of ap.
                                r = O(m, n, cp);
                                for (j = 0; j < k; j++)
                                {
                                    CoreImplementations<A>.Blas.Copy(r, cp.Column(n - k + j), dp.Column(j));
                                }
                                CoreImplementations<A>.Blas.TriangularMultiplyInPlace(MatrixOperationSide.Right, MatrixTriangle.Lower,
                                                TransposeOperation.Transpose, MatrixDiagonal.UnitDiagonal, r, k, Operations<A>.One, ap.From(0, n - k), dp);
                                if (n > k) CoreImplementations<A>.Blas.MultiplyAndAddInPlace(TransposeOperation.None,
                                                TransposeOperation.Transpose, r, k, n - k, Operations<A>.One, cp, ap, Operations<A>.One, dp);
                                CoreImplementations<A>.Blas.TriangularMultiplyInPlace(MatrixOperationSide.Right, MatrixTriangle.Lower,
                                                transposeA, MatrixDiagonal.NonUnitDiagonal, r, k, Operations<A>.One, b, dp);
                                // Neither operand is transposed here, because ap already holds V'
                                // row-wise. This gives C1 := C1 - W V1'.
                                if (n > k) CoreImplementations<A>.Blas.MultiplyAndAddInPlace(TransposeOperation.None,
                                                TransposeOperation.None, r, n - k, k, Operations<A>.Negate(Operations<A>.One), dp, ap, Operations<A>.One, cp);
                                CoreImplementations<A>.Blas.TriangularMultiplyInPlace(MatrixOperationSide.Right, MatrixTriangle.Lower,
                                                TransposeOperation.None, MatrixDiagonal.UnitDiagonal, r, k, Operations<A>.One, ap.From(0, n - k), dp);

                                for (j = 0; j < k; j++)
                                {
                                    var bj = dp.Column(j);
                                    for (i = 0; i < r; i++)
                                    {
                                        cp[i, n - k + j] = Operations<A>.Subtract(cp[i, n - k + j], bj[i]);
                                    }
                                }

                            }
                        }
                    }
                }
            }		
		}
    }
}
