using System;
using Extreme.Collections;
using Extreme.Mathematics;

namespace Extreme.Statistics
{
    /// <summary>
    /// Base of the statistical models: the dependent and independent variables, and the
    /// computation that fits the model to them.
    /// </summary>
    public abstract class Model : ISummarizable
    {
        private readonly VariableCollection dependentVariables;
        private readonly VariableCollection independentVariables;
        private bool computed;

        /// <summary>The data frame the model's variables come from, if it was built from one.</summary>
        protected IDataFrame dataFrame;

        /// <summary>Which columns of <see cref="dataFrame"/> the model reads, if it was built from one.</summary>
        internal ModelColumns YF;

        /// <summary>
        /// Initializes a model that takes at most the given numbers of dependent and independent
        /// variables.
        /// </summary>
        protected Model(int maxDependentVariables, int maxIndependentVariables)
        {
            dependentVariables = new VariableCollection(maxDependentVariables);
            independentVariables = new VariableCollection(maxIndependentVariables);
        }

        /// <summary>Gets the dependent variables.</summary>
        public VariableCollection DependentVariables
        {
            get { return dependentVariables; }
        }

        /// <summary>Gets the independent variables.</summary>
        public VariableCollection IndependentVariables
        {
            get { return independentVariables; }
        }

        /// <summary>Gets whether the model has been computed.</summary>
        public bool Computed
        {
            get { return computed; }
        }

        /// <summary>Gets the number of observations the model is fitted to.</summary>
        public abstract int NumberOfObservations { get; }

        /// <summary>Fits the model to its variables.</summary>
        public void Compute()
        {
            computed = false;
            ComputeModel();
            computed = true;
        }

        /// <summary>Marks the model as not computed, after a change of its settings.</summary>
        protected void ResetComputation()
        {
            computed = false;
        }

        /// <summary>Does the work of fitting the model.</summary>
        protected abstract void ComputeModel();

        /// <summary>Returns a summary of the model.</summary>
        public virtual string Summarize(SummaryOptions options)
        {
            return ToString();
        }

        /// <summary>
        /// Whether <paramref name="other"/> is nested in this model: the same dependent variables,
        /// and each of its independent variables is one of this model's.
        /// </summary>
        protected bool Contains(Model other)
        {
            if (other == null)
                throw new ArgumentNullException("other");
            if (other.dependentVariables.Count != dependentVariables.Count)
                return false;
            for (int i = 0; i < dependentVariables.Count; i++)
                if (!ReferenceEquals(other.dependentVariables[i], dependentVariables[i]))
                    return false;
            foreach (var variable in other.independentVariables)
                if (!independentVariables.Contains(variable))
                    return false;
            return true;
        }

        /// <summary>The exception for a result asked of a model that has not been computed.</summary>
        protected static InvalidOperationException CreateNotComputedException()
        {
            return new InvalidOperationException(StringResources.GetString("modelNotComputed"));
        }
    }
}
