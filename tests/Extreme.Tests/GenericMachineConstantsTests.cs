using System;
using Xunit;

namespace Extreme.Tests
{
    public class GenericMachineConstantsTests
    {
        [Fact]
        public void SafeMinimumOfTheDoubleTableHasAFiniteReciprocal()
        {
            // DLAMCH's safe minimum: the smallest normal number (1/MaxValue is smaller), so that
            // 1/S does not overflow; the tables give 'P' = 'E' * 'B'.
            double sfmin = GenericLapackRoutines<double>.DLAMCH('S');
            Assert.Equal(2.2250738585072014E-308, sfmin);
            Assert.False(double.IsInfinity(1.0 / sfmin));
            Assert.Equal(GenericLapackRoutines<double>.DLAMCH('E') * GenericLapackRoutines<double>.DLAMCH('B'), GenericLapackRoutines<double>.DLAMCH('P'));
        }
    }
}
