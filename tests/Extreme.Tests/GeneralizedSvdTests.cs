using System;
using Extreme.Collections;
using Extreme.Mathematics.Generic;
using Extreme.Mathematics.Generic.LinearAlgebra.Implementation;
using Xunit;

namespace Extreme.Tests
{
    public class GeneralizedSvdTests
    {
        [Fact]
        public void GeneralizedSingularValuesOfADiagonalPairAreTheRatios()
        {
            // The generic routines run on the generic BLAS.
            CoreImplementations<double>.Blas = new GenericBlas<double>();
            // A = [1 1; 0 2] (by columns), B = [1 0; 0 1]: the pairs alpha/beta are the singular
            // values of A B^-1 = A, sqrt(3 +- sqrt(5)) = 2.288 and 0.874, with alpha^2 + beta^2 = 1.
            var a = new Array2D<double>(new double[] { 1, 0, 1, 2 }, 0, 2);
            var b = new Array2D<double>(new double[] { 1, 0, 0, 1 }, 0, 2);
            var alpha = new Array1D<double>(2);
            var beta = new Array1D<double>(2);
            var none = new Array2D<double>(1, 1);
            GenericLapackRoutines<double>.O('N', 'N', 'N', 2, 2, 2, out int k, out int l, a, b, alpha, beta, none, none, none,
                new Array1D<double>(10), new Array1D<int>(2), out int info);
            Assert.Equal(0, info);
            Assert.Equal(0, k);
            Assert.Equal(2, l);
            var ratios = new[] { alpha[0] / beta[0], alpha[1] / beta[1] };
            Array.Sort(ratios);
            Assert.Equal(Math.Sqrt(3 - Math.Sqrt(5)), ratios[0], 12);
            Assert.Equal(Math.Sqrt(3 + Math.Sqrt(5)), ratios[1], 12);
            Assert.Equal(1.0, alpha[0] * alpha[0] + beta[0] * beta[0], 12);
        }
    }
}
