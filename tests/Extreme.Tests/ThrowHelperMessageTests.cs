using System;
using Xunit;

namespace Extreme.Tests
{
    public class ThrowHelperMessageTests
    {
        [Fact]
        public void NoSampleIsAnInvalidOperationEvenWithoutTheStringTable()
        {
            var e = Assert.Throws<InvalidOperationException>(() => ThrowHelper.ThrowNoSample());
            Assert.Equal("testOneNoSample", e.Message);
        }
    }
}
