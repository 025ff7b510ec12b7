namespace Extreme.Collections
{
    using Extreme.Mathematics.Generic;

    /// <summary>
    /// A vector seen as levels of a categorical scale.
    /// </summary>
    public interface ICategoricalVector
    {
        /// <summary>Gets the levels, in sorted order.</summary>
        object[] CategoryIndex { get; }

        /// <summary>Gets, for each element, the index of its level, or -1 for a missing element.</summary>
        Vector<int> LevelIndexes { get; }
    }
}
