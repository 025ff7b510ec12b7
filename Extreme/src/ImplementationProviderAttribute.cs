using System;

namespace Extreme
{
    /// <summary>
    /// Names a class derived from <see cref="ImplementationProvider"/> whose implementations an
    /// assembly offers. ProviderManager reads these attributes from each assembly it loads; an open
    /// generic type is closed over the element type of the implementation that is requested.
    /// </summary>
    [AttributeUsage(AttributeTargets.Assembly, AllowMultiple = true)]
    public sealed class ImplementationProviderAttribute : Attribute
    {
        public ImplementationProviderAttribute(Type providerType)
        {
            ProviderType = providerType;
        }

        /// <summary>
        /// Gets the provider type.
        /// </summary>
        public Type ProviderType { get; private set; }
    }
}
