using System.IO;
using System.Runtime.Serialization.Formatters.Binary;
using Extreme.Mathematics;
using Xunit;

namespace Extreme.Tests
{
    public class BandMatrixSerializationTests
    {
        private static T RoundTrip<T>(T value)
        {
            var formatter = new BinaryFormatter();
            using (var stream = new MemoryStream())
            {
                formatter.Serialize(stream, value);
                stream.Position = 0;
                return (T)formatter.Deserialize(stream);
            }
        }

        // [1 3 0]
        // [2 4 6]
        // [0 5 7]
        private static readonly double[] Tridiagonal = { 1, 2, 0, 3, 4, 5, 0, 6, 7 };

        [Fact]
        public void BandMatrixKeepsItsBandsThroughSerialization()
        {
            var a = Matrix.CreateBanded(3, 3, 1, 1);
            a[0, 0] = 1; a[1, 0] = 2; a[0, 1] = 3; a[1, 1] = 4; a[2, 1] = 5; a[1, 2] = 6; a[2, 2] = 7;
            var b = RoundTrip(a);
            Assert.Equal(1, b.LowerBandwidth);
            Assert.Equal(1, b.UpperBandwidth);
            Assert.Equal(Tridiagonal, b.ToArray());
        }
    }
}
