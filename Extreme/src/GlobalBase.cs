using System;

namespace Extreme
{
    /// <summary>
    /// Marks places in the code that a valid state never reaches.
    /// </summary>
    internal static class GlobalBase
    {
        /// <summary>
        /// Called where every valid case has been handled before: reaching it is an error.
        /// </summary>
        internal static void Unreachable()
        {
            throw new InvalidOperationException();
        }
    }
}
