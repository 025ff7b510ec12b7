using System;
using System.ComponentModel;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.SignalProcessing;
using Xunit;

namespace Extreme.Tests
{
    public class ManagedFftTests
    {
        private static readonly double R2 = Math.Sqrt(2), R3 = Math.Sqrt(3);

        // The DFT of 1..6: X0 = 21, Xk = 6 / (exp(-i pi k/3) - 1) for k > 0.
        private static readonly DoubleComplex[] RampSpectrum =
        {
            new DoubleComplex(21, 0), new DoubleComplex(-3, 3 * R3), new DoubleComplex(-3, R3),
            new DoubleComplex(-3, 0), new DoubleComplex(-3, -R3), new DoubleComplex(-3, -3 * R3)
        };

        private static void AssertClose(DoubleComplex expected, DoubleComplex actual)
        {
            Assert.Equal(expected.Re, actual.Re, 12);
            Assert.Equal(expected.Im, actual.Im, 12);
        }

        [Fact]
        public void FftRefusesWithoutALicence()
        {
            Assert.Throws<LicenseException>(() => Extreme.Mathematics.Generic.SignalProcessing.Fft<double>.CreateComplex(8));
        }

        [Fact]
        public void ComplexForwardOfLengthSixMatchesTheHandDft()
        {
            // 6 is not a power of two: Bluestein's method over radix-2 transforms of length 16.
            var x = new DoubleComplex[6];
            for (int j = 0; j < 6; j++) x[j] = new DoubleComplex(j + 1);
            var output = new ArraySlice<DoubleComplex>(6);
            new ManagedFftPlan(6).Forward(new ArraySlice<DoubleComplex>(x), output, 1.0);
            for (int k = 0; k < 6; k++)
                AssertClose(RampSpectrum[k], output[k]);
        }

        [Fact]
        public void RealForwardOfLengthEightGivesTheHalfSpectrum()
        {
            // x = 1,1,1,1,0,0,0,0: X0 = 4, X1 = 1 - i(1 + sqrt 2), X2 = 0, X3 = 1 - i(sqrt 2 - 1), X4 = 0.
            var x = new double[] { 1, 1, 1, 1, 0, 0, 0, 0 };
            var output = new ArraySlice<DoubleComplex>(5);
            new ManagedFftPlan(8).Forward(new ArraySlice<double>(x), output, 1.0);
            AssertClose(new DoubleComplex(4, 0), output[0]);
            AssertClose(new DoubleComplex(1, -(1 + R2)), output[1]);
            AssertClose(new DoubleComplex(0, 0), output[2]);
            AssertClose(new DoubleComplex(1, -(R2 - 1)), output[3]);
            AssertClose(new DoubleComplex(0, 0), output[4]);
        }

        [Fact]
        public void RealBackwardRebuildsTheSignalFromTheHalfSpectrum()
        {
            // Only X0..X3 are read; X4 and X5 are the conjugates of X2 and X1.
            var half = new ArraySlice<DoubleComplex>(new[] { RampSpectrum[0], RampSpectrum[1], RampSpectrum[2], RampSpectrum[3] });
            var output = new ArraySlice<double>(6);
            new ManagedFftPlan(6).Backward(half, output, 1.0 / 6);
            for (int j = 0; j < 6; j++)
                Assert.Equal(j + 1, output[j], 12);
        }
    }
}
