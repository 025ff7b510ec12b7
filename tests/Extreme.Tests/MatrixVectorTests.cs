using System.Collections.Generic;
using Extreme.Mathematics;
using Extreme.Mathematics.LinearAlgebra;
using Extreme.Collections;
using Xunit;

namespace Extreme.Tests
{
    public class MatrixVectorTests
    {
        private sealed class SwapList : IPermutable
        {
            public readonly List<double> Items;
            public SwapList(params double[] items) { Items = new List<double>(items); }
            public void Permute(Permutation permutation) { permutation.Apply(this); }
            public void Swap(int i, int j) { var t = Items[i]; Items[i] = Items[j]; Items[j] = t; }
        }

        private sealed class Sparse : ISparseVector<double>
        {
            private readonly int[] indexes;
            private readonly double[] values;
            public Sparse(int[] indexes, double[] values) { this.indexes = indexes; this.values = values; }
            public SparseArray<double> GetStoredEntries() { return new SparseArray<double>(indexes.Length, indexes, values); }
        }

        [Fact]
        public void SparseDotProductMatchesIndexesByMergeAndBySearch()
        {
            // Merge: only indexes 3 and 5 meet, 3*10 + 4*0.5 = 32.
            var a = new Sparse(new[] { 1, 3, 5 }, new double[] { 2, 3, 4 });
            var b = new Sparse(new[] { 0, 3, 5 }, new double[] { 1, 10, 0.5 });
            Assert.Equal(32.0, SparseArrayOperations.DotProduct(a, b));

            // One entry against thirteen takes the binary search: 2 * 7 = 14, in both orders.
            var single = new Sparse(new[] { 7 }, new double[] { 2 });
            var many = new int[13];
            var manyValues = new double[13];
            for (int i = 0; i < 13; i++) { many[i] = i; manyValues[i] = i; }
            Assert.Equal(14.0, SparseArrayOperations.DotProduct(single, new Sparse(many, manyValues)));
            Assert.Equal(14.0, SparseArrayOperations.DotProduct(new Sparse(many, manyValues), single));
            Assert.Equal(0.0, SparseArrayOperations.DotProduct(new Sparse(new[] { 20 }, new double[] { 2 }), new Sparse(many, manyValues)));

            // Two vectors with no stored entries have a zero product.
            var empty = new Sparse(new int[0], new double[0]);
            Assert.Equal(0.0, SparseVectorDotProduct<double>.DotProduct(empty, empty));
        }

        [Fact]
        public void AttributesGiveBackTheirStructureAndFollowATranspose()
        {
            var upper = ArrayAttributes.FromStructure(MatrixStructure.UpperTriangular);
            Assert.Equal(MatrixStructure.UpperTriangular, upper.Structure);
            Assert.Equal(MatrixTriangle.Upper, upper.Triangle);
            // Transposing turns the upper triangle into the lower one; conjugating alone does not.
            Assert.Equal(MatrixStructure.LowerTriangular, upper.Transpose(TransposeOperation.ConjugateTranspose).Structure);
            Assert.Equal(MatrixStructure.UpperTriangular, upper.Transpose(TransposeOperation.Conjugate).Structure);
            Assert.Equal(MatrixStructure.Symmetric, ArrayAttributes.FromStructure(MatrixStructure.Symmetric).Structure);
            Assert.Equal(MatrixStructure.General, ArrayAttributes.Full.Structure);
            Assert.Equal(TransposeOperation.Conjugate, TransposeOperation.ConjugateTranspose.Opposite());
        }

        [Fact]
        public void PivotsGiveThePermutationOfTheirInterchanges()
        {
            // LAPACK pivots (one-based) 3, 3, 3: interchange rows 0 and 2, then rows 1 and 2.
            // [10 20 30] -> [30 20 10] -> [30 10 20].
            var p = new PivotVector(3, new[] { 3, 3, 3 }).ToPermutation();
            var values = new double[] { 10, 20, 30 };
            p.Apply(values);
            Assert.Equal(new double[] { 30, 10, 20 }, values);
            Assert.True(p.IsEven);
            Assert.False(p.IsIdentity);

            // Through interchanges on an IPermutable the result is the same.
            var list = new SwapList(10, 20, 30);
            p.Apply(list);
            Assert.Equal(new double[] { 30, 10, 20 }, list.Items);

            p.ApplyInverse(values);
            Assert.Equal(new double[] { 10, 20, 30 }, values);
            Assert.False(new PivotVector(2, new[] { 2, 2 }).ToPermutation().IsEven);
        }

        [Fact]
        public void ComplexUnitBandVectorAndHermitianSolve()
        {
            // Dimension 5, band 7 and 8 at indexes 1 and 2, the unit at index 3.
            var v = new Extreme.Mathematics.LinearAlgebra.Complex.ComplexUnitBandVector(5, 1, 3, UnitPosition.End,
                new DoubleComplex[] { 7, 8 }, 0, 1, false);
            var sub = v.GetSubvector(0, 4, 1);
            Assert.Equal(new DoubleComplex[] { 0, 7, 8, 1, 0 }, new[] { sub[0], sub[1], sub[2], sub[3], sub[4] });
            var dense = Extreme.Mathematics.LinearAlgebra.Complex.ComplexVector.Create(5);
            v.CopyTo(dense, 0);
            Assert.Equal(new DoubleComplex[] { 0, 7, 8, 1, 0 }, new[] { dense[0], dense[1], dense[2], dense[3], dense[4] });
            // Ones at indexes 0 and 1 and no unit: the product with v is 7.
            var ones = new Extreme.Mathematics.LinearAlgebra.Complex.ComplexUnitBandVector(5, 0, 1, new DoubleComplex[] { 1, 1 });
            Assert.Equal((DoubleComplex)7, ones.DotProduct(v));

            // [2 i; -i 3] x = [1, 1] has x = [(3 - i)/5, (2 + i)/5].
            var h = Extreme.Mathematics.LinearAlgebra.Complex.ComplexMatrix.CreateHermitian(2);
            h[0, 0] = 2; h[0, 1] = new DoubleComplex(0, 1); h[1, 1] = 3;
            var x = new HermitianEigenvalueDecomposition(h, true).Solve(
                Extreme.Mathematics.LinearAlgebra.Complex.ComplexVector.Create(new DoubleComplex[] { 1, 1 }), false);
            Assert.True(DoubleComplex.Abs(x[0] - new DoubleComplex(0.6, -0.2)) < 1e-12);
            Assert.True(DoubleComplex.Abs(x[1] - new DoubleComplex(0.4, 0.2)) < 1e-12);
        }
    }
}
