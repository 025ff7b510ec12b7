using Extreme.Collections;
using Xunit;

namespace Extreme.Tests
{
    public class Array2DViewTests
    {
        // A 3 x 3 column-major matrix in a 10-element array starting at offset 1:
        //   column 0 = 1 2 3, column 1 = 4 5 6, column 2 = 7 8 9 (position 0 is unused).
        private static Array2D<double> Matrix()
        {
            var values = new double[] { -1, 1, 2, 3, 4, 5, 6, 7, 8, 9 };
            return new Array2D<double>(values, 1, 3);
        }

        [Fact]
        public void RowColumnDiagonalAndSubarrayReadTheSharedStorage()
        {
            var a = Matrix();
            Assert.Equal(6.0, a[2, 1]);
            Assert.Equal(new double[] { 2, 5, 8 }, a.Row(1).ToArray(3));
            Assert.Equal(new double[] { 7, 8, 9 }, a.Column(2).ToArray(3));
            Assert.Equal(new double[] { 1, 5, 9 }, a.Diagonal(0).ToArray(3));
            Assert.Equal(new double[] { 4, 8 }, a.Diagonal(1).ToArray(2));
            Assert.Equal(new double[] { 2, 6 }, a.Diagonal(-1).ToArray(2));
            // The sub-array from (1, 1) is [5 8; 6 9].
            var sub = a.From(1, 1);
            Assert.Equal(9.0, sub[1, 1]);
            Assert.Equal(new double[] { 6, 9 }, sub.Row(1).ToArray(2));
        }

        [Fact]
        public void WritesThroughAViewReachTheOtherViews()
        {
            var a = Matrix();
            var sub = a.From(1, 1);
            sub[0, 1] = 80;
            Assert.Equal(80.0, a[1, 2]);
            Assert.Equal(80.0, a.Column(2)[1]);
            Assert.Equal(new double[] { 2, 5, 80 }, a.Row(1).ToArray(3));
        }

        [Fact]
        public void NativeArrayCopiesFromItsOffset()
        {
            var memory = System.Runtime.InteropServices.Marshal.AllocHGlobal(5 * sizeof(double));
            try
            {
                System.Runtime.InteropServices.Marshal.Copy(new double[] { 1, 2, 3, 4, 5 }, 0, memory, 5);
                Assert.Equal(new double[] { 3, 4 }, new NativeArray1D<double>(memory, 2).ToArray(2));
            }
            finally
            {
                System.Runtime.InteropServices.Marshal.FreeHGlobal(memory);
            }
        }
    }
}
