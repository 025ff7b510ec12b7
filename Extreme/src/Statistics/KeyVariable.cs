using System.Collections.Generic;

namespace Extreme.Statistics
{
    /// <summary>
    /// The keys of the rows of a data frame as a variable: each key is a level of its own.
    /// </summary>
    public class KeyVariable<T> : CategoricalVariable
    {
        /// <summary>Initializes a variable of the keys.</summary>
        public KeyVariable(string name, IList<T> keys) : base(name, ToObjects(keys))
        {
        }

        private static object[] ToObjects(IList<T> keys)
        {
            var values = new object[keys.Count];
            for (int i = 0; i < values.Length; i++)
                values[i] = keys[i];
            return values;
        }
    }
}
