using Extreme.Collections;
using Extreme.Mathematics;
using Xunit;

namespace Extreme.Tests
{
    public class RealLapackAuxiliaryTests
    {
        [Fact]
        public void ScalingByARatioThatOverflowsIsDoneInSafeStepsAndOnlyOnTheStoredTriangle()
        {
            // cto / cfrom = 1e310 overflows, but each entry times it does not.
            var a = new Array2D<double>(2, 2);
            a[0, 0] = 1e-200; a[0, 1] = 2e-200; a[1, 0] = 5.0; a[1, 1] = 3e-200;
            LapackRoutines.O('U', 0, 0, 1e-300, 1e10, 2, 2, a, out int info);
            Assert.Equal(0, info);
            Assert.Equal(1e110, a[0, 0], 1e96);
            Assert.Equal(2e110, a[0, 1], 1e96);
            Assert.Equal(3e110, a[1, 1], 1e96);
            Assert.Equal(5.0, a[1, 0]);
        }

        [Fact]
        public void OneNormEstimateOfASmallMatrixIsItsLargestColumnSum()
        {
            double[,] m = { { 1, -2 }, { 3, 4 } };
            var v = new Array1D<double>(2);
            var x = new Array1D<double>(2);
            var isgn = new Array1D<int>(2);
            var isave = new Array1D<int>(3);
            double est = 0;
            int kase = 0;
            do
            {
                LapackRoutines.DLACN2(2, v, x, isgn, ref est, ref kase, isave);
                if (kase == 0) break;
                // kase 1: x := A * x, kase 2: x := A' * x.
                double x0 = x[0], x1 = x[1];
                x[0] = kase == 1 ? m[0, 0] * x0 + m[0, 1] * x1 : m[0, 0] * x0 + m[1, 0] * x1;
                x[1] = kase == 1 ? m[1, 0] * x0 + m[1, 1] * x1 : m[0, 1] * x0 + m[1, 1] * x1;
            } while (true);
            Assert.Equal(6.0, est, 12);
        }
    }
}
