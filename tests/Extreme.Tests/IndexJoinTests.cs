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

        [Fact]
        public void RecurrenceOffsetsStartFromThePeriodStart()
        {
            var culture = System.Threading.Thread.CurrentThread.CurrentCulture;
            System.Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.InvariantCulture;
            try
            {
                // Monthly from 15 March falls on the first of each month.
                var months = Index.CreateDateRange(new DateTime(2020, 3, 15), 2, Recurrence.StartOfMonth);
                Assert.Equal(new[] { new DateTime(2020, 3, 1), new DateTime(2020, 4, 1) }, months);
                // Weeks start on Sunday here; the second day of the week of Wednesday 8 January
                // 2020 is Monday 6 January.
                var weeks = Index.CreateDateRange(new DateTime(2020, 1, 8), 2, Recurrence.Weekly.Day(2));
                Assert.Equal(new[] { new DateTime(2020, 1, 6), new DateTime(2020, 1, 13) }, weeks);
            }
            finally
            {
                System.Threading.Thread.CurrentThread.CurrentCulture = culture;
            }
        }

        [Fact]
        public void ExactIndexKeepsKeysAddedAfterTheyWereRead()
        {
            var index = ExactIndex<string>.Create(new[] { "a", "b" });
            Assert.Equal("b", index.GetValue(1));
            Assert.Equal(2, index.Lookup("c", false));
            Assert.Equal("c", index.GetValue(2));
            Assert.Equal(new[] { "a", "b", "c" }, index.Keys);
        }

        [Fact]
        public void FilterSortsByAPartialSortFilterAndComplementsARange()
        {
            // Rows 3, 4, 6 of 7 sorted as 4, 3, 6 by a filter that holds only those three rows.
            var sorted = new Extreme.Statistics.Filter(7, new[] { 3, 4, 6 }).ApplySort(new Extreme.Statistics.Filter(7, new[] { 4, 3, 6 }));
            Assert.Equal(new[] { 4, 3, 6 }, sorted);
            // The complement of the range [2, 5) of 7 rows.
            Assert.Equal(new[] { 0, 1, 5, 6 }, ~new Extreme.Statistics.Filter(7, 2, 5));
        }
    }
}
