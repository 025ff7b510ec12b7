using System.Collections.Generic;
using System.Linq;

namespace Extreme {
    /// <summary>
    /// Provides a set of core implementations.
    /// </summary>
    public class ImplementationProvider {
        private List<IImplementation> implementations = new List<IImplementation>();

        /// <summary>
        /// Initializes a new instance of the <see cref="ImplementationProvider"/> class.
        /// </summary>
        public ImplementationProvider() { }

        /// <summary>
        /// Returns all implementations of the specified type that
        /// are stored or can be created by this factory.
        /// </summary>
        public virtual IEnumerable<T> GetAllImplementations<T>() {
            // OfType is lazy and reads the live list, so calling Add while a result is being
            // enumerated throws. Null entries never appear in the result because OfType skips
            // them.
            return this.implementations.OfType<T>();
        }

        /// <summary>
        /// Adds an implementation to the provider.
        /// </summary>
        public void Add(IImplementation implementation) {
            // Duplicates and nulls are not rejected. The same instance added twice is returned
            // twice.
            this.implementations.Add(implementation);
        }
    }
}
