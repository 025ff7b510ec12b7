using System;
using System.Collections.ObjectModel;

namespace Extreme.Statistics
{
    /// <summary>
    /// The estimated parameters of a model, in the order the model adds them.
    /// </summary>
    public class ParameterCollection : Collection<Parameter>
    {
        private readonly Model model;

        /// <summary>Initializes an empty collection for the parameters of <paramref name="model"/>.</summary>
        public ParameterCollection(Model model)
        {
            this.model = model;
        }

        /// <summary>Gets the model the parameters belong to.</summary>
        public Model Model
        {
            get { return model; }
        }

        /// <summary>Gets the parameter with the given name.</summary>
        public Parameter this[string name]
        {
            get
            {
                foreach (Parameter parameter in this)
                    if (parameter.Name == name)
                        return parameter;
                throw new System.Collections.Generic.KeyNotFoundException(name);
            }
        }
    }
}
