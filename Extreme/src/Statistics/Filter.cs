using System.Collections.Generic;
using System.Linq;
using System;
using System.Diagnostics;

namespace Extreme.Statistics {
    /// <summary>
    /// A filter for sampled data that can be used by some algorithms to restrict the
    /// analysis to parts of the data set.
    /// </summary>
    [DebuggerDisplay("{FilteredLength} of {Length}")]
    [Serializable]
    public class Filter : IEnumerable<int> {
        int[] indexes;
        int length, startIndex, endIndex;

        /// <summary>
        /// Creates a new filter that includes the data points from the start index up to,
        /// but not including, the end index.
        /// </summary>
        public Filter(int length, int startIndex, int endIndex) {
            if (length < 0)
                throw new ArgumentOutOfRangeException("length");
            if (startIndex < 0 || startIndex > length)
                throw new ArgumentOutOfRangeException("startIndex");
            if (endIndex < 0 || endIndex > length)
                throw new ArgumentOutOfRangeException("endIndex");

            // Avoid errors because of redundancy in startIndex and endIndex
            if (startIndex > endIndex)
                endIndex = startIndex;

            this.length = length;
            this.startIndex = startIndex;
            this.endIndex = endIndex;
        }

        /// <summary>
        /// Creates a new filter with the given indexes.
        /// </summary>
        /// <param name="length">The length of the filter, which must be equal or larger
        /// then the individual given indexes.</param>
        /// <param name="indexes">The indexes of data point included in this filter.</param>
        public Filter(int length, int[] indexes)
            : this(length, -1, indexes, false) {
            if (indexes == null)
                throw new ArgumentNullException("indexes");
            if (length < 0)
                throw new ArgumentOutOfRangeException("length");

            // Each index must lie in [0, length). Duplicates and order are not checked here.
            ArgumentCheck.CheckIndexRange(indexes, 0, length);
        }

        internal Filter(int length, int newLength, int[] indexes, bool avoidClone) {
            if (indexes == null)
                throw new ArgumentNullException("indexes");

            // A newLength of -1 means all of the given indexes are used.
            if (newLength == -1)
                newLength = indexes.Length;
            this.length = length;
            // Index-based filters mark their bounds as -1. StartIndex and EndIndex carry no range
            // meaning for them.
            this.startIndex = this.endIndex = -1; // just for safety

            // if we have too many indices, then make a copy of those that we need
            if (newLength < indexes.Length) {
                this.indexes = new int[newLength];
                Array.Copy(indexes, this.indexes, newLength);
            } else if (avoidClone) {
                // We use the array as it is
                this.indexes = indexes;
            } else {
                // We construct a clone so that later changes to the given array
                // do not affect the filter.
                this.indexes = (int[])indexes.Clone();
            }
        }

        /// <summary>
        /// A filter is either a range [startIndex, endIndex) or an explicit index array. The array
        /// being null is what marks the range form.
        /// </summary>
        internal bool HasSimpleBounds {
            get {
                return (indexes == null);
            }
        }

        /// <summary>
        /// Gets the indices providing these filter settings.
        /// </summary>
        internal int[] Indexes {
            get { return indexes; }
        }

       /// <summary>
        /// Gets the length of the filter.
        /// </summary>
        public int Length {
            get { return length; }
            internal set { length = value; }
        }

        /// <summary>
        /// Gets the start index for filters that are not index-based.
        /// </summary>
        /// <remarks>Normally, a filter contains an array of indices of data points that
        /// are to be included in the analysis.
        /// </remarks>
        public int StartIndex {
            get { return startIndex; }
            internal set { startIndex = value; }
        }

        /// <summary>
        /// Gets the last index for filters that are not index-based.
        /// </summary>
        /// <remarks>Normally, a filter contains an array of indices of data points that
        /// are to be included in the analysis. </remarks>
        public int EndIndex {
            get { return endIndex; }
            internal set { endIndex = value; }
        }

        /// <summary>
        /// Gets the index at the given index.
        /// </summary>
        public int this[int index] {
            get {
                if (index < 0 || index >= FilteredLength)
                    throw new ArgumentOutOfRangeException("index");

                // For a range filter, the n-th selected point is start + n. For example, with
                // range [3,7), this[1] is 4.
                if (HasSimpleBounds)
                    return index + startIndex;
                else
                    return indexes[index];
            }
        }

        /// <summary>
        /// Returns the number of data point selected by the filter.
        /// </summary>
        public int FilteredLength {
            get {
                if (HasSimpleBounds)
                    return endIndex - startIndex;
                else
                    return indexes.Length;
            }
        }

        /// <summary>
        /// Gets a filter of the same type that has the inverse order of <see cref="Indexes"/>.
        /// </summary>
        public Filter GetReverse() {
            // This reads indexes directly, so it assumes an index-based filter. The result is a
            // new, independent filter.
            int l = indexes.Length;
            int[] newIndexes = new int[l];

            for (int i = 0; i < l; i++)
                newIndexes[i] = indexes[l - 1 - i];

            return new Filter(length, newIndexes);
        }

        /// <summary>
        /// Modifies a filter with applied sorting order so that it represents a sorting
        /// of the filtered input.
        /// </summary>
        /// <param name="sortFilter">The result of sorting.</param>
        public Filter ApplySort(Filter sortFilter) {
            if (sortFilter == null)
                return this;

            // Map the indices we had to the ones obtained through sorting. For
            // example, to indices 3,4,6 of a data set may have sortIndices of
            // 4,3,6. Then the map will be [.,.,.,1,0,.,2].
            int[] sortMap = new int[sortFilter.Length];
            for (int i = 0; i < sortFilter.FilteredLength; i++)
                sortMap[sortFilter[i]] = i;

            int[] newIndexes = new int[FilteredLength];

            // Apply the map to the indices of the original sorting. We start with
            // indices 3,4,6, which lead now to a new sorting of 0,1,2. 
            int[] loopFilter;
            if (HasSimpleBounds) {
                loopFilter = new int[FilteredLength];
                for (int i = 0; i < loopFilter.Length; i++) {
                    loopFilter[i] = startIndex + i;
                    newIndexes[i] = sortMap[startIndex + i];
                }
            } else {
                // This is a clone because the sort below reorders loopFilter in place, and the
                // filter's own indexes must stay unchanged.
                loopFilter = (int[])indexes.Clone();
                for (int i = 0; i < loopFilter.Length; i++)
                    newIndexes[i] = sortMap[loopFilter[i]];
            }
            // Sorting newIndexes as keys carries loopFilter along with them, so loopFilter ends up
            // ordered by each position's rank in sortFilter. For example, positions 3,4,6 with
            // ranks 1,0,2 become 4,3,6.
            SortHelper.Sort<int>(newIndexes, loopFilter);

            // Return a filter that has all the combined indices.
            return new Filter(length, loopFilter.Length, loopFilter, true);
        }

        /// <summary>
        /// Returns a filter with the complement index set of the given filter.
        /// </summary>
        public static Filter Complement(Filter filter) {
            // Sizing the result as length minus FilteredLength assumes the indexes are distinct
            // and lie in [0, length). For example, length 7 with indexes {6,3,4} gives 4 slots.
            int[] newIndexes = new int[filter.length - filter.FilteredLength];
            int[] oldIndexes = filter.HasSimpleBounds ? filter.ToArray() : filter.indexes;
            // Sorting a clone keeps the caller's order intact, and sorting lets one forward pass
            // over 0..length-1 skip each included index. For example, sorted {3,4,6} over length 7
            // yields {0,1,2,5}.
            oldIndexes = (int[])oldIndexes.Clone();
            Array.Sort(oldIndexes);

            int j = 0, k = 0;
            for (int i = 0; i < filter.length; i++) {
                // Once k has passed the last old index, every remaining position belongs to the
                // complement.
                if (k >= oldIndexes.Length || i != oldIndexes[k])
                    newIndexes[j++] = i;
                else
                    k++;
            }

            return new Filter(filter.length, newIndexes);
        }

        /// <summary>
        /// Returns a filter that has only indexed that were already included in both
        /// filters.
        /// </summary>
        /// <remarks><para>The filters must have the same overall <see
        /// cref="Length"/>. If the filters are missing data (=have a smaller FilteredLength),
        /// then they do not necessarily have the same number of data points over which
        /// they filter.</para>
        /// 
        /// <para>The resulting filter will filter out those data points that are filtered
        /// out in either of the two original filters.</para></remarks>
        public static Filter Intersection(Filter filter1, Filter filter2) {
            if (filter1 == null)
                throw new ArgumentNullException("filter1");
            if (filter2 == null)
                throw new ArgumentNullException("filter2");
            if (filter1.Length != filter2.Length)
                ThrowHelper.ThrowDimensionMismatch("filter1", "filter2");

            if (filter1.HasSimpleBounds && filter2.HasSimpleBounds) {
                // The overlap of two ranges is [max start, min end). If they are disjoint, the
                // constructor clamps the end to the start, giving an empty filter.
                return new Filter(filter1.Length, Math.Max(filter1.StartIndex, filter2.StartIndex),
                    Math.Min(filter1.EndIndex, filter2.EndIndex));
            }

            // After this swap, filter1 always holds an index array, so filter1.indexes can be read
            // below without a null check.
            if (filter1.HasSimpleBounds) {
                Filter tmp = filter1;
                filter1 = filter2;
                filter2 = tmp;
            }

            // The intersection has no more elements than the smaller side. Unused slots are cut
            // off after the scan.
            int maxLength = Math.Min(filter1.FilteredLength, filter2.FilteredLength);
            int[] newIndexes = new int[maxLength];
            int j = 0;

            if (filter2.HasSimpleBounds) {
                // This is a special case for which we don't really need to construct
                // a filter and a set, and binary lookup. As a performance hack, we
                // avoid it.
                int s = filter2.StartIndex;
                int e = filter2.EndIndex;
                // The result keeps filter1's index order, restricted to the range [s, e).
                for (int i = 0; i < filter1.FilteredLength; i++) {
                    int index = filter1.indexes[i];
                    if ((index >= s) && (index < e))
                        newIndexes[j++] = index;
                }
            } else {
                // Binary search runs over a sorted copy of the smaller filter while the larger one
                // is scanned, so the result follows the larger filter's order.
                if (filter1.FilteredLength < filter2.FilteredLength) {
                    Filter tmp = filter1;
                    filter1 = filter2;
                    filter2 = tmp;
                }

                // Now filter1 is always greater or equal in terms of size to filter 2
                // so let's look up each element of filter1 in a sorted filter2 using
                // binary search O(n) * O(m log m)
                int[] indexes = (int[])filter2.Indexes.Clone();
                Array.Sort(indexes);
                for (int i = 0; i < filter1.FilteredLength; i++) {
                    int index = filter1.indexes[i];
                    if (Array.BinarySearch(indexes, index) >= 0)
                        newIndexes[j++] = index;
                }
            }

            if (j < maxLength) {
                int[] tmp = new int[j];
                Array.Copy(newIndexes, tmp, j);
                newIndexes = tmp;
            }

            return new Filter(filter1.Length, newIndexes);
        }

        /// <summary>
        /// Returns a filter that belongs to any of those of the given filters.
        /// </summary>
        /// <remarks><para>The filters must have the same overall <see
        /// cref="Length"/>. If the filters are missing data (=have a smaller FilteredLength),
        /// then they do not necessarily have the same number of data points over which
        /// they filter.</para>
        /// 
        /// <para>The resulting filter will filter out only those data points that are
        /// filtered out in both of the two original filters.</para></remarks>
        public static Filter Union(Filter filter1, Filter filter2) {
            int[] array;

            if (filter1 == null)
                throw new ArgumentNullException("filter1");
            if (filter2 == null)
                throw new ArgumentNullException("filter2");
            if (filter1.Length != filter2.Length)
                ThrowHelper.ThrowDimensionMismatch("filter1", "filter2");

            if (filter1.HasSimpleBounds && filter2.HasSimpleBounds) {
                // The two ranges touch or overlap, with filter1 starting first, so one range from
                // filter1's start to the larger end covers both. For example, [2,5) and [5,8) give
                // [2,8).
                if (filter1.startIndex <= filter2.startIndex && filter1.endIndex >= filter2.startIndex) {
                    return new Filter(filter1.Length, filter1.StartIndex,
                        Math.Max(filter1.EndIndex, filter2.EndIndex));
                }

                if (filter2.startIndex <= filter1.startIndex && filter2.endIndex >= filter1.startIndex) {
                    return new Filter(filter1.Length, filter2.StartIndex,
                        Math.Max(filter1.EndIndex, filter2.EndIndex));
                }

                // In this case, we have to have two ranges. Let's save up on some 
                // complicated stuff and construct an index array.
                array = new int[filter1.FilteredLength + filter2.FilteredLength];
                for (int i = 0; i < filter1.FilteredLength; i++)
                    array[i] = filter1.startIndex + i;
                for (int i = 0; i < filter2.FilteredLength; i++)
                    array[filter1.FilteredLength + i] = filter2.startIndex + i;
                return new Filter(filter1.Length, array);
            }

            if (filter1.HasSimpleBounds) {
                Filter tmp = filter1;
                filter1 = filter2;
                filter2 = tmp;
            }

            // A union cannot exceed the total length, nor the sum of both counts. The buffer is
            // trimmed after filling, once overlaps have been dropped.
            int maxLength = Math.Min(filter1.Length, filter1.FilteredLength + filter2.FilteredLength);
            array = new int[maxLength];
            int j = 0;

            if (filter2.HasSimpleBounds) {
                // As before in the intersection: This is a special case that we need
                // not deal with using the general case in terms of performance.
                int s = filter2.StartIndex;
                int e = filter2.EndIndex;
                // The range goes in first, then only those indexes of filter1 that fall outside
                // [s, e) are appended, so no position appears twice.
                for (int i = s; i < e; i++)
                    array[i - s] = i;
                j = e - s;
                for (int i = 0; i < filter1.FilteredLength; i++) {
                    int index = filter1.indexes[i];
                    if (index < s || e <= index)
                        array[j++] = index;
                }
            } else {
                if (filter1.FilteredLength < filter2.FilteredLength) {
                    Filter tmp = filter1;
                    filter1 = filter2;
                    filter2 = tmp;
                }

                // Now filter1 is always greater or equal in terms of size to filter 2
                // so let's look up each element of filter1 in a sorted filter2 using
                // binary search O(n) * O(m log m)
                int[] sortedIndices = (int[])filter2.Indexes.Clone();
                Array.Sort(sortedIndices);
                // The sorted copy of the smaller filter becomes the start of the result. Only
                // indexes of filter1 that are absent from it are appended after it.
                Array.Copy(sortedIndices, array, sortedIndices.Length);
                j = sortedIndices.Length;
                for (int i = 0; i < filter1.FilteredLength; i++) {
                    int index = filter1.indexes[i];
                    if (Array.BinarySearch(sortedIndices, index) < 0)
                        array[j++] = index;
                }
            }

            if (j < maxLength) {
                int[] tmp = new int[j];
                Array.Copy(array, tmp, j);
                array = tmp;
            }

            // The union is returned in ascending order, whatever the order of its inputs.
            Array.Sort(array);
            return new Filter(filter1.Length, array);
        }

        /// <summary>
        /// Returns a filter whose indexes run in reverse order,
        /// i.e. Reverse(100) results in a filter where <see cref="Indexes"/> is equal to {99,98,97,...,0}.
        /// </summary>
        public static Filter Reverse(int length) {
            int[] indexes = new int[length];
            for (int i = 0; i < length; i++)
                indexes[i] = length - 1 - i;

            return new Filter(length, indexes);
        }

        /// <summary>
        /// Analogous to <see cref="Intersection"/>
        /// </summary>
        public static Filter operator &(Filter filter1, Filter filter2) {
            return Filter.Intersection(filter1, filter2);
        }

        /// <summary>
        /// Analogous to <see cref="Union"/>
        /// </summary>
        public static Filter operator |(Filter filter1, Filter filter2) {
            return Filter.Union(filter1, filter2);
        }

        /// <summary>
        /// Analogous to <see cref="Complement"/>
        /// </summary>
        public static Filter operator ~(Filter filter) {
            return Filter.Complement(filter);
        }

        #region IEnumerable implementation

        /// <summary>
        /// Returns an enumerator for the data points in the filter.
        /// </summary>
        public IEnumerator<int> GetEnumerator() {
            if (HasSimpleBounds)
                return Enumerable.Range(startIndex, endIndex - startIndex).GetEnumerator();
            else
                return ((IEnumerable<int>)indexes).GetEnumerator();
        }

        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() {
            return GetEnumerator();
        }

        #endregion
    }
}
