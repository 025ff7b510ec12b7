using System;
using Extreme.Collections;
using Xunit;

namespace Extreme.Tests
{
    public class IndexJoinTests
    {
        [Fact]
        public void LeftJoinMapsRepeatedLeftKeysAndDropsRightOnlyKeys()
        {
            var join = JoinTable<string>.Create(new[] { "a", "b", "a" }, new[] { "b", "c" }, JoinType.Left);
            Assert.Equal(new[] { "a", "b" }, join.Index);
            Assert.Equal(new[] { 0, 1, 0 }, join.LeftMap);
            Assert.Equal(new[] { -1, 0 }, join.RightMap);
        }

        [Fact]
        public void InnerJoinKeepsCommonKeysInRightOrder()
        {
            var join = JoinTable<string>.Create(new[] { "a", "b", "c" }, new[] { "c", "a", "d" }, JoinType.Inner);
            Assert.Equal(new[] { "c", "a" }, join.Index);
            Assert.Equal(new[] { 2, 0 }, join.LeftMap);
            Assert.Equal(new[] { 0, 1 }, join.RightMap);
        }

        [Fact]
        public void UnionAppendsNewKeysAndIntersectKeepsLeftOrder()
        {
            var left = Index.Create(new[] { "a", "b", "c" });
            var right = Index.Create(new[] { "d", "c", "a" });
            Assert.Equal(new[] { "a", "b", "c", "d" }, Index.Union(left, right));
            Assert.Equal(new[] { "a", "c" }, Index.Intersect(left, right));
        }

        [Fact]
        public void WeeklyDateIndexFindsNearestDateEachWay()
        {
            var start = new DateTime(2020, 1, 6);
            var index = Index.CreateDateRange(start, 4, Recurrence.Weekly);
            Assert.Equal(new DateTime(2020, 1, 27), index[3]);
            Assert.Equal(2, index.Lookup(new DateTime(2020, 1, 20)));
            Assert.Equal(-1, index.Lookup(new DateTime(2020, 1, 21)));
            Assert.Equal(3, index.LookupNearest(new DateTime(2020, 1, 21), Direction.Forward));
            Assert.Equal(2, index.LookupNearest(new DateTime(2020, 1, 21), Direction.Backward));
            Assert.Equal(-1, index.LookupNearest(new DateTime(2020, 2, 1), Direction.Forward));
        }
    }
}
