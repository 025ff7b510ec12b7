using System.ComponentModel;
using Xunit;

namespace Extreme.Tests
{
    public class LicenseRefusalTests
    {
        [Fact]
        public void EnsureLicensedRefusesWithoutAKey()
        {
            Assert.Throws<LicenseException>(() => License.EnsureLicensed());
        }
    }
}
