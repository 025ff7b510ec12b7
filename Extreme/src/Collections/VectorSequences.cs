namespace Extreme.Collections
{
    using System.Collections.Generic;
    using Extreme.Mathematics.Generic;

    /// <summary>
    /// Typed vector sequences seen as columns of any type.
    /// </summary>
    internal static class VectorSequences
    {
        /// <summary>Returns the vectors as <see cref="IVector"/>s.</summary>
        public static IEnumerable<IVector> AsVectors<T>(IEnumerable<Vector<T>> vectors)
        {
            foreach (var vector in vectors)
                yield return vector;
        }
    }
}
