using System;

namespace Extreme.Collections
{
    /// <summary>
    /// A vector of any element type, as a column of a data frame sees it.
    /// </summary>
    public interface IVector
    {
        /// <summary>The number of elements.</summary>
        int Length { get; }

        /// <summary>The type of the elements.</summary>
        Type ElementType { get; }

        /// <summary>The name of the vector, or <c>null</c>.</summary>
        string Name { get; set; }

        /// <summary>The format string for the elements, or <c>null</c>.</summary>
        string FormatString { get; set; }

        /// <summary>The labels of the elements, or <c>null</c>.</summary>
        IIndex Index { get; set; }

        /// <summary>
        /// The vector with elements of type <typeparamref name="U"/>: the vector itself when its
        /// elements have that type, otherwise a converted copy.
        /// </summary>
        Mathematics.Generic.Vector<U> As<U>();

        /// <summary>The element at the index, boxed.</summary>
        object GetValue(int index);

        /// <summary>Whether the element at the index is missing.</summary>
        bool IsMissing(int index);

        /// <summary>
        /// The elements from <paramref name="startIndex"/> to <paramref name="endIndex"/>
        /// (inclusive), every <paramref name="stride"/>th one.
        /// </summary>
        IVector GetValues(int startIndex, int endIndex, int stride);

        /// <summary>
        /// The elements at the specified positions, in that order; a negative position gives a
        /// missing value. Without positions (<c>null</c>), a copy of all the elements.
        /// </summary>
        IVector GetValues(int[] indexes);

        /// <summary>
        /// The vector with <paramref name="count"/> missing values added at the end, or at the
        /// start when <paramref name="atStart"/> is <c>true</c>.
        /// </summary>
        IVector AppendMissingValues(int count, bool atStart);

        /// <summary>The elements followed by the elements of <paramref name="other"/>.</summary>
        IVector Append(IVector other);

        /// <summary>
        /// A copy with each missing value replaced by the nearest value before it
        /// (<see cref="Direction.Forward"/>) or after it; at most <paramref name="limit"/> are replaced.
        /// </summary>
        IVector FillMissingValues(Direction direction, int limit);

        /// <summary>
        /// Returns the permutation that puts the elements in the specified order: element i of the
        /// permutation is the position of the element that comes i-th.
        /// </summary>
        Mathematics.Permutation Sort(Statistics.SortOrder sortOrder);

        /// <summary>The elements as levels of a categorical scale.</summary>
        ICategoricalVector AsCategorical();
    }
}
