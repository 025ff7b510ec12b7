using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;
using Extreme.Mathematics.Generic.LinearAlgebra;
using Extreme.Mathematics.Generic.LinearAlgebra.Implementation;
using Xunit;

namespace Extreme.Tests
{
    public class GenericLinearAlgebraTests
    {
        [Fact]
        public void GenericBlasMultipliesByTheTransposeAndSolvesATriangle()
        {
            var blas = new GenericBlas<double>();
            // A = [1 2 3; 4 5 6] by columns; y := 2 Aᵀ [1 1] + y = 2 [5 7 9] + [1 1 1].
            var a = new Array2D<double>(new double[] { 1, 4, 2, 5, 3, 6 }, 0, 2);
            var y = new double[] { 1, 1, 1 };
            blas.MultiplyAndAddInPlace(TransposeOperation.Transpose, 2, 3, 2.0, a,
                new ArraySlice<double>(new double[] { 1, 1 }), 1.0, new ArraySlice<double>(y));
            Assert.Equal(new double[] { 11, 15, 19 }, y);

            // U = [2 1; 0 4], U x = [4 8]: x1 = 2, x0 = (4 - 2) / 2 = 1.
            var u = new Array2D<double>(new double[] { 2, 0, 1, 4 }, 0, 2);
            var x = new double[] { 4, 8 };
            blas.TriangularSolveInPlace(MatrixTriangle.Upper, TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal, 2, u, new ArraySlice<double>(x));
            Assert.Equal(new double[] { 1, 2 }, x);
        }

        [Fact]
        public void GenericTallDiagonalProductScalesAllOfY()
        {
            // diag(2, 3) as 3 by 2: y = A [1 1] + 2 [1 1 1] = [4 5 2].
            var operations = new GenericSparseLinearAlgebraOperations<double>();
            int[] rows = { 0, 1 }, begin = { 0, 1 }, end = { 1, 2 };
            var y = new double[] { 1, 1, 1 };
            operations.MultiplyAndAddInPlace(TransposeOperation.None, 3, 2, 1.0, MatrixStructure.Diagonal, MatrixTriangle.Both,
                MatrixDiagonal.NonUnitDiagonal, new double[] { 2, 3 }, rows, begin, end,
                new ArraySlice<double>(new double[] { 1, 1 }), 2.0, new ArraySlice<double>(y));
            Assert.Equal(new double[] { 4, 5, 2 }, y);

            // The unit diagonal of a 2 by 3 matrix: y = A [1 2 3] + 2 [1 1] = [3 4].
            var w = new double[] { 1, 1 };
            operations.MultiplyAndAddInPlace(TransposeOperation.None, 2, 3, 1.0, MatrixStructure.Diagonal, MatrixTriangle.Both,
                MatrixDiagonal.UnitDiagonal, new double[0], new int[0], new int[3], new int[3],
                new ArraySlice<double>(new double[] { 1, 2, 3 }), 2.0, new ArraySlice<double>(w));
            Assert.Equal(new double[] { 3, 4 }, w);

            var one = new Complex<double>(1, 0);
            var z = new[] { one, one, one };
            operations.MultiplyAndAddInPlace(TransposeOperation.None, 3, 2, one, MatrixStructure.Diagonal, MatrixTriangle.Both,
                MatrixDiagonal.NonUnitDiagonal, new[] { new Complex<double>(2, 0), new Complex<double>(3, 0) }, rows, begin, end,
                new ArraySlice<Complex<double>>(new[] { one, one }), new Complex<double>(2, 0), new ArraySlice<Complex<double>>(z));
            Assert.Equal(new[] { new Complex<double>(4, 0), new Complex<double>(5, 0), new Complex<double>(2, 0) }, z);
        }

        [Fact]
        public void SparseLUSolvesWithARowInterchange()
        {
            // [1 2 0; 3 4 0; 0 0 2] x = [5 11 4] has x = [1 2 2]; column 0 pivots on row 1.
            var a = Matrix<double>.CreateSparse(3, 3,
                new[] { 0, 1, 0, 1, 2 }, new[] { 0, 0, 1, 1, 2 }, new double[] { 1, 3, 2, 4, 2 });
            var lu = new SparseLUDecomposition<double>(a, false);
            lu.PivotingStrategy = SparseColumnOrdering.Natural;
            var b = Vector<double>.CreateSparse(3);
            b[0] = 5; b[1] = 11; b[2] = 4;
            var x = lu.SolveSparse(b);
            Assert.Equal(1.0, x[0], 12);
            Assert.Equal(2.0, x[1], 12);
            Assert.Equal(2.0, x[2], 12);
        }

        [Fact]
        public void GenericSparseSolveGivesTheDenseSolution()
        {
            // [4 1 0; 1 3 1; 0 1 2] x = [1 2 3], by the generic sparse and the double dense solve.
            var a = Matrix<double>.CreateSparse(3, 3,
                new[] { 0, 1, 0, 1, 2, 1, 2 }, new[] { 0, 0, 1, 1, 1, 2, 2 }, new double[] { 4, 1, 1, 3, 1, 1, 2 });
            var x = a.Solve(Vector<double>.Create(1.0, 2.0, 3.0));
            var dense = Matrix.Create(new double[,] { { 4, 1, 0 }, { 1, 3, 1 }, { 0, 1, 2 } }).Solve(Vector.Create(1.0, 2.0, 3.0));
            for (int i = 0; i < 3; i++)
                Assert.Equal(dense[i], x[i], 12);
        }

        [Fact]
        public void CopyToAnOverlappingStridedViewOfTheSameArrayReadsEveryValueFirst()
        {
            // Elements 0, 2, 4, 6 go to 2, 4, 6, 8 of the same array: a plain forward copy would
            // write 0 into position 2 before reading it.
            var values = new double[] { 0, 1, 2, 3, 4, 5, 6, 7, 8 };
            var all = Vector<double>.Create(values, true);
            all.GetSubvector(0, 6, 2, Intent.Writable).CopyTo(all.GetSubvector(2, 8, 2, Intent.Writable), 0);
            Assert.Equal(new double[] { 0, 1, 0, 3, 2, 5, 4, 7, 6 }, values);

            // The complex vector with the target one element on: 0, 2, 4, 6 go to 6, 8, 10, 12.
            var complex = new DoubleComplex[13];
            for (int i = 0; i < 13; i++) complex[i] = new DoubleComplex(i, 0);
            var whole = new Extreme.Mathematics.LinearAlgebra.Complex.ComplexDenseVector(13, complex, 0, 1);
            whole.GetSubvector(0, 6, 2).CopyTo(whole.GetSubvector(4, 12, 2), 1);
            Assert.Equal(new double[] { 4, 0, 2, 4, 6 }, new[] { complex[4].Re, complex[6].Re, complex[8].Re, complex[10].Re, complex[12].Re });
        }

        [Fact]
        public void BandLUFactorsHoldTheMultipliers()
        {
            // A = [1 2 0; 3 4 5; 0 6 7]: column 0 pivots on 3 (multiplier 1/3), column 1 on 6
            // (multiplier (2/3)/6 = 1/9); L holds them below its unit diagonal.
            var a = Matrix<double>.CreateBanded(3, 3, 1, 1);
            var c = Matrix<Complex<double>>.CreateBanded(3, 3, 1, 1);
            double[,] values = { { 1, 2, 0 }, { 3, 4, 5 }, { 0, 6, 7 } };
            for (int i = 0; i < 3; i++)
                for (int j = System.Math.Max(0, i - 1); j <= System.Math.Min(2, i + 1); j++)
                {
                    a[i, j] = values[i, j];
                    c[i, j] = new Complex<double>(values[i, j], 0);
                }
            var l = a.GetLUDecomposition(false).LowerTriangularFactor;
            var cl = c.GetLUDecomposition(false).LowerTriangularFactor;
            Assert.Equal(1.0 / 3, l[1, 0], 14);
            Assert.Equal(1.0 / 9, l[2, 1], 14);
            Assert.Equal(0.0, l[2, 0]);
            Assert.Equal(1.0 / 3, cl[1, 0].Re, 14);
            Assert.Equal(1.0 / 9, cl[2, 1].Re, 14);
            Assert.Equal(0.0, cl[2, 0].Re);
        }

        [Fact]
        public void DecompositionConstantAndDiagonalMatricesMultiplyAVector()
        {
            // [3 5; 1 2] needs no row interchange, so L U is the matrix itself: A x = [13 5] and
            // A' x = [5 9] for x = [1 2].
            var lu = Matrix<double>.Create(new double[,] { { 3, 5 }, { 1, 2 } }).GetLUDecomposition(false);
            var x = Vector<double>.Create(1.0, 2.0);
            Assert.Equal(new double[] { 13, 5 }, LinearOperator<double>.MultiplyInto(lu, TransposeOperation.None, x, null).ToArray());
            Assert.Equal(new double[] { 5, 9 }, LinearOperator<double>.MultiplyInto(lu, TransposeOperation.Transpose, x, null).ToArray());

            // Every element of a constant 2 by 3 matrix of 2 times [1 2 3] is 2 * 6.
            var constant = Matrix<double>.CreateConstant(2, 3, 2.0);
            Assert.Equal(new double[] { 12, 12 }, LinearOperator<double>.MultiplyInto(constant, Vector<double>.Create(1.0, 2.0, 3.0), null).ToArray());

            // diag(i, 2)^H [1 1] = [-i 2].
            var diagonal = Matrix<Complex<double>>.CreateDiagonal(Vector<Complex<double>>.Create(new Complex<double>(0, 1), new Complex<double>(2, 0)));
            var product = LinearOperator<Complex<double>>.MultiplyInto(diagonal, TransposeOperation.ConjugateTranspose,
                Vector<Complex<double>>.Create(new Complex<double>(1, 0), new Complex<double>(1, 0)), null);
            Assert.Equal(new Complex<double>(0, -1), product[0]);
            Assert.Equal(new Complex<double>(2, 0), product[1]);
        }

        [Fact]
        public void QTimesAVectorLeavesTheVectorAlone()
        {
            // Q e0 is the first column of Q, ±[0.6 0.8] for A = [3 1; 4 2]; e0 stays as it was.
            var c = Matrix<Complex<double>>.Create(2, 2,
                new[] { new Complex<double>(3, 0), new Complex<double>(4, 0), new Complex<double>(1, 0), new Complex<double>(2, 0) },
                MatrixElementOrder.ColumnMajor).GetQRDecomposition().OrthogonalFactor;
            var ce = Vector<Complex<double>>.Create(new Complex<double>(1, 0), new Complex<double>(0, 0));
            var cq = c.Multiply(ce);
            Assert.Equal(0.6, cq[0].Magnitude, 12);
            Assert.Equal(0.8, cq[1].Magnitude, 12);
            Assert.Equal(new Complex<double>(1, 0), ce[0]);
            Assert.Equal(new Complex<double>(0, 0), ce[1]);

            var q = Matrix<double>.Create(new double[,] { { 3, 1 }, { 4, 2 } }).GetQRDecomposition().OrthogonalFactor;
            var e = Vector<double>.Create(1.0, 0.0);
            var product = q.Multiply(e);
            Assert.Equal(0.6, System.Math.Abs(product[0]), 12);
            Assert.Equal(0.8, System.Math.Abs(product[1]), 12);
            Assert.Equal(new double[] { 1, 0 }, e.ToArray());
        }

        [Fact]
        public void QRDeterminantCountsOnlyTheReflectorsInUse()
        {
            // diag(2, 3) needs no reflection, so det = 6; [3 1; 4 2] needs one, so det(Q) = -1
            // and det = 2.
            Assert.Equal(6.0, Matrix<double>.Create(new double[,] { { 2, 0 }, { 0, 3 } }).GetQRDecomposition().GetDeterminant(), 12);
            var qr = Matrix<double>.Create(new double[,] { { 3, 1 }, { 4, 2 } }).GetQRDecomposition();
            Assert.Equal(2.0, qr.GetDeterminant(), 12);
            Assert.Equal(-1.0, qr.OrthogonalFactor.GetDeterminant());

            // The complex diag(i, 1) has det i, and [3 1; 4 2] has det 2 with |det(Q)| = 1.
            var ci = Matrix<Complex<double>>.CreateDiagonal(Vector<Complex<double>>.Create(new Complex<double>(0, 1), new Complex<double>(1, 0))).ToDenseMatrix();
            var d = ci.GetQRDecomposition().GetDeterminant();
            Assert.Equal(0.0, d.Re, 12);
            Assert.Equal(1.0, d.Im, 12);
            var cqr = Matrix<Complex<double>>.Create(2, 2,
                new[] { new Complex<double>(3, 0), new Complex<double>(4, 0), new Complex<double>(1, 0), new Complex<double>(2, 0) },
                MatrixElementOrder.ColumnMajor).GetQRDecomposition();
            Assert.Equal(2.0, cqr.GetDeterminant().Re, 12);
            Assert.Equal(-1.0, cqr.OrthogonalFactor.GetDeterminant().Re, 12);
        }

        [Fact]
        public void TransposeOfATallMatrixTimesAMatrixHasItsColumnCountOfRows()
        {
            // [1 2; 3 4; 5 6]' [1 1 1]' = [9 12]'.
            var a = Matrix<double>.Create(new double[,] { { 1, 2 }, { 3, 4 }, { 5, 6 } });
            var product = a.MultiplyTranspose(Matrix<double>.Create(new double[,] { { 1 }, { 1 }, { 1 } }));
            Assert.Equal(2, product.RowCount);
            Assert.Equal(new double[] { 9, 12 }, product.ToArray());
        }

        [Fact]
        public void DiagonalMatrixRowMajorArrayAndRank()
        {
            // diag(1, 2, 3) as 3 by 4, row by row.
            var d = Matrix<double>.CreateDiagonal(3, 4, Vector<double>.Create(1.0, 2.0, 3.0));
            Assert.Equal(new double[] { 1, 0, 0, 0, 0, 2, 0, 0, 0, 0, 3, 0 }, d.ToArray(MatrixElementOrder.RowMajor));
            Assert.Equal(0, Matrix<double>.CreateDiagonal(Vector<double>.Create(0.0, 0.0)).Rank());
        }

        [Fact]
        public void HermitianMatrixConjugatesTheMirroredHalf()
        {
            // H = [1 4-5i; 4+5i 2], written below the stored upper triangle.
            var h = Matrix<Complex<double>>.CreateHermitian(2);
            h[0, 0] = new Complex<double>(1, 0);
            h[1, 1] = new Complex<double>(2, 0);
            h[1, 0] = new Complex<double>(4, 5);
            Assert.Equal(new Complex<double>(4, 5), h[1, 0]);
            Assert.Equal(new Complex<double>(4, -5), h[0, 1]);
            Assert.Equal(new Complex<double>(4, 5), h.GetDiagonal(-1)[0]);

            // conj(H) [i 1] = [1 4+5i; 4-5i 2] [i 1] = [4+6i, 2+4i+5].
            var product = LinearOperator<Complex<double>>.MultiplyInto(h, TransposeOperation.Conjugate,
                Vector<Complex<double>>.Create(new Complex<double>(0, 1), new Complex<double>(1, 0)), null);
            Assert.Equal(new Complex<double>(4, 6), product[0]);
            Assert.Equal(new Complex<double>(7, 4), product[1]);

            // i [1 1 1] [1 1 1]^H i^H has every element 1, added through the lower triangle.
            var lower = Matrix<Complex<double>>.CreateHermitian(3, new Complex<double>[9], MatrixTriangle.Lower);
            lower.AddOuterProduct(new Complex<double>(1, 0), Vector<Complex<double>>.CreateConstant(3, new Complex<double>(0, 1)));
            for (int i = 0; i < 3; i++)
                for (int j = 0; j < 3; j++)
                    Assert.Equal(new Complex<double>(1, 0), lower[i, j]);
        }

        static HermitianMatrix<Complex<double>> TwoByTwoHermitian()
        {
            // H = [2 i; -i 3] has the eigenvalues (5 -+ sqrt 5) / 2.
            var h = Matrix<Complex<double>>.CreateHermitian(2);
            h[0, 0] = new Complex<double>(2, 0);
            h[1, 1] = new Complex<double>(3, 0);
            h[0, 1] = new Complex<double>(0, 1);
            return h;
        }

        [Fact]
        public void HermitianEigenvectorsSatisfyTheEigenEquation()
        {
            var eig = TwoByTwoHermitian().GetEigenvalueDecomposition(true);
            var h = TwoByTwoHermitian();
            for (int k = 0; k < 2; k++)
            {
                var v = eig.Eigenvectors.GetColumn(k);
                var hv = LinearOperator<Complex<double>>.MultiplyInto(h, TransposeOperation.None, v, null);
                Assert.Equal(1.0, v.Norm().Re, 12);
                for (int i = 0; i < 2; i++)
                    Assert.True((hv[i] - eig.Eigenvalues[k] * v[i]).Magnitude < 1e-12);
            }
        }

        [Fact]
        public void EigenvalueDecompositionsOfSymmetricAndHermitianMatricesLeaveTheMatrixAlone()
        {
            var h = TwoByTwoHermitian();
            var eig = h.GetEigenvalueDecomposition();
            Assert.Equal((5 - System.Math.Sqrt(5)) / 2, eig.Eigenvalues[0].Re, 12);
            Assert.Equal((5 + System.Math.Sqrt(5)) / 2, eig.Eigenvalues[1].Re, 12);
            Assert.Equal(new Complex<double>(0, 1), h[0, 1]);

            // [2 1; 1 2] has the eigenvalues 1 and 3.
            var s = Matrix<double>.CreateSymmetric(2, new double[] { 2, 1, 1, 2 }, MatrixTriangle.Upper, false);
            var seig = s.GetEigenvalueDecomposition();
            Assert.Equal(1.0, seig.Eigenvalues[0], 12);
            Assert.Equal(3.0, seig.Eigenvalues[1], 12);
            Assert.Equal(1.0, s[1, 0]);
        }

        [Fact]
        public void SymmetricAndHermitianEigenvalueDecompositionsSolve()
        {
            // [2 i; -i 3] x = [1 0] has x = [3 i] / 5; the transposed system has x = [3 -i] / 5.
            var eig = TwoByTwoHermitian().GetEigenvalueDecomposition();
            var b = Vector<Complex<double>>.Create(new Complex<double>(1, 0), new Complex<double>(0, 0));
            var x = eig.Solve(b);
            var xt = eig.SolveInto(TransposeOperation.Transpose, b, null);
            var xm = eig.Solve(Matrix<Complex<double>>.Create(2, 1, new[] { b[0], b[1] }, MatrixElementOrder.ColumnMajor));
            Assert.True((x[1] - new Complex<double>(0, 0.2)).Magnitude < 1e-12);
            Assert.True((xm[1, 0] - new Complex<double>(0, 0.2)).Magnitude < 1e-12);
            Assert.True((xt[1] - new Complex<double>(0, -0.2)).Magnitude < 1e-12);
            Assert.Equal(0.6, x[0].Re, 12);

            var s = Matrix<double>.CreateSymmetric(3, new double[] { 4, 1, 0.5, 1, 3, 1, 0.5, 1, 2 }, MatrixTriangle.Upper, false);
            var rb = Vector<double>.Create(1.0, 2.0, 3.0);
            var expected = Matrix.Create(new double[,] { { 4, 1, 0.5 }, { 1, 3, 1 }, { 0.5, 1, 2 } }).Solve(Vector.Create(1.0, 2.0, 3.0));
            var sx = s.GetEigenvalueDecomposition().Solve(rb);
            for (int i = 0; i < 3; i++)
                Assert.Equal(expected[i], sx[i], 12);
        }

        [Fact]
        public void HermitianMatrixSwapsAndScalesRowsAndColumns()
        {
            // Element (i, j) of the lower-stored A is 10 i + j below the diagonal; swapping 0 and 2
            // gives P A P.
            var a = Matrix<double>.CreateHermitian(4, new double[16], MatrixTriangle.Lower);
            for (int i = 0; i < 4; i++)
                for (int j = 0; j <= i; j++)
                    a[i, j] = i == j ? i + 1 : 10 * i + j;
            var before = a.ToDenseMatrix();
            a.SwapRowsAndColumns(0, 2);
            int[] p = { 2, 1, 0, 3 };
            for (int i = 0; i < 4; i++)
                for (int j = 0; j < 4; j++)
                    Assert.Equal(before[p[i], p[j]], a[i, j]);

            // diag(1, 2, 3) B diag(1, 2, 3) on the stored upper triangle of B = [1 1 2; 1 2 12; 2 12 3].
            var b = Matrix<double>.CreateHermitian(3, new double[9], MatrixTriangle.Upper);
            b[0, 0] = 1; b[0, 1] = 1; b[0, 2] = 2; b[1, 1] = 2; b[1, 2] = 12; b[2, 2] = 3;
            b.ScaleRowsAndColumns(Vector<double>.Create(1.0, 2.0, 3.0));
            Assert.Equal(new double[] { 1, 2, 6, 2, 8, 72, 6, 72, 27 }, b.ToArray(MatrixElementOrder.RowMajor));

            // For a 3 by 2 matrix of ones, the Left outer product is 2 by 2 with every element 3.
            var outer = HermitianMatrix<double>.FromOuterProduct(Matrix<double>.CreateConstant(3, 2, 1.0));
            Assert.Equal(new double[] { 3, 3, 3, 3 }, outer.ToArray());
        }

        [Fact]
        public void BandVectorCopyAndSubvectorLeaveTheRestAlone()
        {
            // [0 5 0] copied to positions 2 to 4 of a band over all of 1..8 changes only those.
            var target = new BandVector<double>(8, 0, 7, new double[] { 1, 2, 3, 4, 5, 6, 7, 8 });
            new BandVector<double>(3, 1, 1, new double[] { 5 }).CopyTo(target, 2);
            Assert.Equal(new double[] { 1, 2, 0, 5, 0, 6, 7, 8 }, target.ToArray());

            // Elements 0 to 2 lie before a band that starts at 3.
            var v = new BandVector<double>(6, 3, 4, new double[] { 1, 2 });
            Assert.Equal(new double[] { 0, 0, 0 }, v.GetSubvector(0, 2).ToArray());
        }

        [Fact]
        public void AggregateRowsByGroupsTheColumnsOfEachRow()
        {
            // Columns 0 and 2 form group 0 and columns 1 and 3 group 1: one row of group sums per row.
            var m = Matrix<double>.Create(new double[,] { { 1, 2, 3, 4 }, { 5, 6, 7, 8 }, { 9, 10, 11, 12 } });
            var result = m.AggregateRowsBy<double>((IGrouping)Grouping.Group(new[] { 0, 1, 0, 1 }), Aggregators.Sum);
            Assert.Equal(3, result.RowCount);
            Assert.Equal(new double[] { 4, 6, 12, 14, 20, 22 }, result.ToArray(MatrixElementOrder.RowMajor));
        }

        [Fact]
        public void TransposedAndStridedMatrixViewsReadTheViewedElements()
        {
            // A = [1 2 3; 4 5 6]. Row 1, columns 0 and 2, transposed, is the column [4; 6].
            var a = Matrix<double>.Create(2, 3, new double[] { 1, 4, 2, 5, 3, 6 }, MatrixElementOrder.ColumnMajor);
            var v = a.GetSubmatrix(1, 1, 1, 0, 2, 2, TransposeOperation.Transpose);
            Assert.Equal(new[] { 2, 1 }, new[] { v.RowCount, v.ColumnCount });
            Assert.Equal(new[] { 4.0, 6.0 }, new[] { v[0, 0], v[1, 0] });

            // Columns 0 and 2 give [1 3; 4 6]; its transpose and conjugate transpose are [1 4; 3 6].
            var s = a.GetSubmatrix(0, 1, 1, 0, 2, 2, TransposeOperation.None);
            foreach (var t in new[] { s.Transpose(), s.ConjugateTranspose() })
            {
                Assert.Equal(new[] { 2, 2 }, new[] { t.RowCount, t.ColumnCount });
                Assert.Equal(new[] { 1.0, 4.0, 3.0, 6.0 }, new[] { t[0, 0], t[0, 1], t[1, 0], t[1, 1] });
            }
        }

        [Fact]
        public void WideUpperTriangularTimesTransposedSymmetricMatchesTheDenseProduct()
        {
            var u = TriangularMatrix<double>.ExtractUpperTriangle(
                Matrix<double>.Create(2, 3, new double[] { 1, 0, 2, 3, 4, 5 }, MatrixElementOrder.ColumnMajor));
            var s = SymmetricMatrix<double>.FromOuterProduct(
                Matrix<double>.Create(3, 3, new double[] { 1, 2, 0, 0, 1, 1, 1, 0, 2 }, MatrixElementOrder.ColumnMajor));
            var product = Matrix<double>.MultiplyInto(u, TransposeOperation.None, s, TransposeOperation.Transpose, null);
            var expected = Matrix<double>.MultiplyInto(u.ToDenseMatrix(), TransposeOperation.None,
                s.ToDenseMatrix(), TransposeOperation.None, null);
            for (int i = 0; i < 2; i++)
                for (int j = 0; j < 3; j++)
                    Assert.Equal(expected[i, j], product[i, j], 10);
        }

        [Fact]
        public void SymmetricOuterProductWithAMiddleMatrixGivesATransposeBA()
        {
            // A = [1 2 3; 4 5 6], B = diag(2, 1): A'BA has (0,0) = 2 + 16 and (1,2) = 12 + 30.
            var a = Matrix<double>.Create(2, 3, new double[] { 1, 4, 2, 5, 3, 6 }, MatrixElementOrder.ColumnMajor);
            var b = Matrix<double>.Create(2, 2, new double[] { 2, 0, 0, 1 }, MatrixElementOrder.ColumnMajor);
            var s = SymmetricMatrix<double>.FromOuterProduct(a, b, MatrixOperationSide.Left);
            Assert.Equal(new[] { 18.0, 42.0 }, new[] { s[0, 0], s[1, 2] });
        }

        [Fact]
        public void ThinSvdGivesItsFactorsBeforeAndAfterDecomposing()
        {
            var a = Matrix<double>.Create(3, 2, new double[] { 1, 2, 3, 4, 5, 7 }, MatrixElementOrder.ColumnMajor);
            var thin = Extreme.Mathematics.LinearAlgebra.SingularValueDecompositionFactors.Thin;
            Assert.Equal(3, a.GetSingularValueDecomposition(thin).Factors.Count);
            var svd = a.GetSingularValueDecomposition(thin);
            svd.Decompose();
            Assert.Equal(3, svd.Factors.Count);
        }

        [Fact]
        public void SignalMatrixStridedColumnSkipsRows()
        {
            var m = new Extreme.Mathematics.Generic.SignalProcessing.ComplexConjugateSignalMatrix<double>(4, 4);
            for (int r = 0; r < 4; r++)
                m[r, 0] = new Complex<double>(r + 1, 0);
            var column = m.GetColumn(0, 0, 3, 2);
            Assert.Equal(2, column.Length);
            Assert.Equal(new[] { 1.0, 3.0 }, new[] { column[0].Re, column[1].Re });
        }

        [Fact]
        public void SparseVectorMaxAndMinIndexWithAllEntriesNegative()
        {
            var v = Vector<double>.CreateSparse(3, new[] { 0, 1, 2 }, new double[] { -3, -1, -2 });
            Assert.Equal(1, v.MaxIndex());
            Assert.Equal(0, v.MinIndex());
        }

        [Fact]
        public void StridedViewRunsBackwardWithANegativeStride()
        {
            // Elements 6, 4, 2, 0 of a vector that has no subvector type of its own.
            var view = Vector<double>.CreateConstant(7, 1.0).GetSubvector(6, 0, -2);
            Assert.Equal(4, view.Length);
            Assert.Equal(4.0, view.Sum());
        }
    }
}
