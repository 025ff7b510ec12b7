using Xunit;

namespace Extreme.Tests
{
    public class RTTests
    {
        [Fact]
        public void NextCompositeSkipsNumbersWithOtherPrimeFactors()
        {
            Assert.Equal(8, RT.NextComposite(7));
            Assert.Equal(12, RT.NextComposite(11));
            Assert.Equal(30, RT.NextComposite(30));
        }
    }
}
