using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;
using Xunit;

namespace Extreme.Tests
{
    public class DataFrameTests
    {
        // Rows (g, x, y): (a, 1, 10), (b, 2, 20), (a, 3, 30), (b, 4, 40), (a, 5, 60).
        private static DataFrame<long, string> Frame()
        {
            var frame = new DataFrame<long, string>();
            frame["g"] = Vector<string>.Create(new[] { "a", "b", "a", "b", "a" });
            frame["x"] = Vector<double>.Create(1.0, 2.0, 3.0, 4.0, 5.0);
            frame["y"] = Vector<double>.Create(10.0, 20.0, 30.0, 40.0, 60.0);
            return frame;
        }

        [Fact]
        public void AggregateByGroupsTheRowsOnTheKeyColumn()
        {
            // Group a: x {1, 3, 5} mean 3, y {10, 30, 60} mean 100/3;
            // group b: x {2, 4} mean 3, y {20, 40} mean 30.
            var means = Frame().AggregateBy<string, double>("g", Aggregators.Mean);
            Assert.Equal(2, means.RowCount);
            Assert.Equal(2, means.ColumnCount);
            Assert.Equal("a", means.RowIndex[0]);
            Assert.Equal("b", means.RowIndex[1]);
            var x = means.GetColumn("x");
            var y = means.GetColumn("y");
            Assert.Equal(3.0, x[0], 12);
            Assert.Equal(3.0, x[1], 12);
            Assert.Equal(100.0 / 3, y[0], 12);
            Assert.Equal(30.0, y[1], 12);
        }
    }
}
