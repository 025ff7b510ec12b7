using System;
using Extreme.Mathematics;
using Xunit;

namespace Extreme.Tests
{
    public class SpecialAiryBesselTests
    {
        [Fact]
        public void ZetaOfThreeIsAperysConstant()
        {
            Assert.Equal(1.2020569031595942, Special.Zeta(3), 14);
            Assert.Equal(-1.0 / 12, Special.Zeta(-1), 14);
        }

        [Fact]
        public void AiryDerivativesMatchTheTableAndTheWronskian()
        {
            // Ai'(1) = -0.15914744129679 and Ai'(-5) = 0.32719281855444 (tables); in every range
            // Ai Bi' - Ai' Bi = 1/pi.
            Assert.Equal(-0.1591474412967932, Special.AiryAiPrime(1), 14);
            Assert.Equal(0.3271928185544435, Special.AiryAiPrime(-5), 14);
            foreach (double x in new[] { -30.0, -3.0, -1.5, 0.5, 1.5, 3.0, 9.0 })
                Assert.Equal(1 / Math.PI, Special.AiryAi(x) * Special.AiryBiPrime(x) - Special.AiryAiPrime(x) * Special.AiryBi(x), 14);
        }

        [Fact]
        public void BesselJBeyondFourAndOfHalfOrder()
        {
            // J0(10) = -0.2459357644513483, J1(10) = 0.0434727461688614 (tables);
            // J_(1/2)(x) = sqrt(2/(pi x)) sin x.
            Assert.Equal(-0.2459357644513483, Special.BesselJ0(10), 14);
            Assert.Equal(0.0434727461688614, Special.BesselJ1(10), 14);
            Assert.Equal(Math.Sqrt(2 / (Math.PI * 7.5)) * Math.Sin(7.5), Special.BesselJ(0.5, 7.5), 14);
        }
    }
}
