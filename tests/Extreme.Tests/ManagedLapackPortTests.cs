using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.LinearAlgebra.Implementation;
using Xunit;

namespace Extreme.Tests
{
    public class ManagedLapackPortTests
    {
        [Fact]
        public void SmallestSingularValueOfTwoColumnsIsZeroOnlyWhenTheyAreParallel()
        {
            CoreImplementations.LinearAlgebra = new ManagedDoubleLinearAlgebraOperations();
            var x = new ArraySlice<DoubleComplex>(new[] { new DoubleComplex(3, 0), new DoubleComplex(0, 0) });
            var y = new ArraySlice<DoubleComplex>(new[] { new DoubleComplex(0, 0), new DoubleComplex(0, 4) });
            RQ.O(2, x, y, out double ssmin);
            Assert.Equal(3.0, ssmin, 12);

            x = new ArraySlice<DoubleComplex>(new[] { new DoubleComplex(1, 1), new DoubleComplex(2, 0) });
            y = new ArraySlice<DoubleComplex>(new[] { new DoubleComplex(2, 2), new DoubleComplex(4, 0) });
            RQ.O(2, x, y, out ssmin);
            Assert.Equal(0.0, ssmin, 12);
        }
    }
}
