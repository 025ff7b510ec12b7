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
    

        [Fact]
        public void ColumnsWithDifferentRowKeysAreAlignedOnTheirUnion()
        {
            // x and w on keys {1, 2}, y on keys {2, 3}: the rows are the union {1, 2, 3}, and each
            // column is missing where its own keys lack the row.
            var keys12 = Index.Create(new long[] { 1, 2 });
            var x = Vector<double>.Create<long>(new[] { 10.0, 20.0 }, keys12);
            var y = Vector<double>.Create<long>(new[] { 200.0, 300.0 }, Index.Create(new long[] { 2, 3 }));
            var w = Vector<double>.Create<long>(new[] { 1.0, 2.0 }, keys12);
            var frame = new DataFrame<long, string>(new IVector[] { x, y, w }, new[] { "x", "y", "w" });
            Assert.Equal(new long[] { 1, 2, 3 }, frame.RowIndex);
            var fy = frame.GetColumn("y");
            var fw = frame.GetColumn("w");
            Assert.True(double.IsNaN(fy[0]));
            Assert.Equal(200.0, fy[1]);
            Assert.Equal(300.0, fy[2]);
            Assert.Equal(1.0, fw[0]);
            Assert.Equal(2.0, fw[1]);
            Assert.True(double.IsNaN(fw[2]));
        }
    

        [Fact]
        public void LeftJoinOnTheRowKeysKeepsTheRowsOfTheFirstFrame()
        {
            // Keys {0, 1, 2} joined with keys {1, 2, 3}: the rows 0, 1, 2 stay; the second frame's
            // x is missing for key 0, and the shared column name is changed on each side.
            var left = new DataFrame<long, string>();
            left["x"] = Vector<double>.Create<long>(new[] { 1.0, 2.0, 3.0 }, Index.Create(new long[] { 0, 1, 2 }));
            var right = new DataFrame<long, string>();
            right["x"] = Vector<double>.Create<long>(new[] { 20.0, 30.0, 40.0 }, Index.Create(new long[] { 1, 2, 3 }));
            var join = left.JoinOnIndexWith(right, JoinType.Left, k => k + "_l", k => k + "_r");
            Assert.Equal(new long[] { 0, 1, 2 }, join.RowIndex);
            Assert.Equal(new[] { "x_l", "x_r" }, join.ColumnIndex);
            var xr = join.GetColumn("x_r");
            Assert.True(double.IsNaN(xr[0]));
            Assert.Equal(20.0, xr[1]);
            Assert.Equal(30.0, xr[2]);
            Assert.Equal(3.0, join.GetColumn("x_l")[2]);
        }

        [Fact]
        public void InnerAndOuterJoinOnTheRowKeys()
        {
            // Keys {10, 20, 30} with {20, 30, 40}: inner keeps 20 and 30, outer all four keys.
            var left = new DataFrame<long, string>();
            left["a"] = Vector<double>.Create<long>(new[] { 1.0, 2.0, 3.0 }, Index.Create(new long[] { 10, 20, 30 }));
            var right = new DataFrame<long, string>();
            right["b"] = Vector<double>.Create<long>(new[] { 20.0, 30.0, 40.0 }, Index.Create(new long[] { 20, 30, 40 }));
            var inner = left.JoinOnIndexWith(right, JoinType.Inner, k => k, k => k);
            Assert.Equal(new long[] { 20, 30 }, inner.RowIndex);
            Assert.Equal(new[] { 2.0, 3.0 }, inner.GetColumn("a"));
            Assert.Equal(new[] { 20.0, 30.0 }, inner.GetColumn("b"));
            var outer = left.JoinOnIndexWith(right, JoinType.Outer, k => k, k => k);
            Assert.Equal(new long[] { 10, 20, 30, 40 }, outer.RowIndex);
            Assert.Equal(new[] { 1.0, 2.0, 3.0, double.NaN }, outer.GetColumn("a"));
            Assert.Equal(new[] { double.NaN, 20.0, 30.0, 40.0 }, outer.GetColumn("b"));
        }
    }
}
