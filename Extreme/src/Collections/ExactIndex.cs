namespace Extreme.Collections
{
    using System.Collections.Generic;

    partial class ExactIndex<T>
    {
        private IComparer<T> comparer;
        private IEqualityComparer<T> equalityComparer;
        private Dictionary<T, int> indexDictionary;
        private T[] keyArray;
        private List<T> missingKeys;
    }
}
