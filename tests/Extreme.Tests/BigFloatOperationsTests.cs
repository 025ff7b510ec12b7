using System;
using Extreme.Mathematics;
using Xunit;

namespace Extreme.Tests
{
    public class BigFloatOperationsTests
    {
        static bool Near(BigFloat value, BigFloat expected, int bits)
        {
            return BigFloat.Abs(value - expected).CompareTo(BigFloat.ScaleByPowerOfTwo(BigFloat.One, -bits)) <= 0;
        }

        [Fact]
        public void GenericOperationsOnBigFloatCarryTheGoalsPrecision()
        {
            // At the 100-bit goal: sqrt(2)^2 = 2, 4 atan(1) = pi (Machin's pi), log(exp(3)) = 3,
            // and pi lies just above the double nearest it (3.14159265358979311...).
            BigFloat two = new BigFloat(2.0), three = new BigFloat(3.0);
            BigFloat root = Operations<BigFloat>.Sqrt(two);
            Assert.True(Near(root * root, two, 96));
            BigFloat pi = Operations<BigFloat>.Pi;
            Assert.True(Near(new BigFloat(4.0) * BigFloat.Atan2(BigFloat.One, BigFloat.One), pi, 96));
            Assert.True(pi.CompareTo(new BigFloat(Math.PI)) > 0 && Near(pi, new BigFloat(Math.PI), 50));
            Assert.True(Near(BigFloat.Log(Operations<BigFloat>.Exp(three)), three, 94));
            Assert.Equal(new BigFloat(2.0), BigFloat.Round(new BigFloat(2.5), 0, RoundingMode.TowardsNearest));
        }
    }
}
