using Extreme.Collections;
using Xunit;

namespace Extreme.Tests
{
    public class LapackRowInterchangeTests
    {
        // Rows r0 = 1, r1 = 2, r2 = 3 in every column (column j holds row + 10 * j).
        private static Array2D<double> Rows(int columns)
        {
            var a = new Array2D<double>(3, columns);
            for (int i = 0; i < 3; i++)
                for (int j = 0; j < columns; j++)
                    a[i, j] = i + 1 + 10 * j;
            return a;
        }

        [Fact]
        public void PivotsAreAppliedInOrderForwardAndInReverseOrderBackward()
        {
            // One-based pivots: row 1 <-> row 2, then row 2 <-> row 3.
            var pivots = new Array1D<int>(new[] { 2, 3, 3 });

            var forward = Rows(2);
            GenericLapackRoutines<double>.O(2, forward, 1, 3, pivots, 1);
            Assert.Equal(new double[] { 2, 3, 1 }, forward.Column(0).ToArray(3));

            var backward = Rows(2);
            GenericLapackRoutines<double>.O(2, backward, 1, 3, pivots, -1);
            Assert.Equal(new double[] { 3, 1, 2 }, backward.Column(0).ToArray(3));
        }

        [Fact]
        public void InterchangesReachEveryColumnPastTheFirstBlockOf32()
        {
            var a = Rows(33);
            GenericLapackRoutines<double>.O(33, a, 1, 1, new Array1D<int>(new[] { 3 }), 1);
            Assert.Equal(new double[] { 3, 2, 1 }, a.Column(0).ToArray(3));
            Assert.Equal(new double[] { 323, 322, 321 }, a.Column(32).ToArray(3));
        }
    }
}
