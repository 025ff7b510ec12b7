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
    }
}
