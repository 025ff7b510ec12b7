using System.Collections.Generic;
using Extreme.Mathematics;
using Extreme.Mathematics.LinearAlgebra;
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
    }
}
