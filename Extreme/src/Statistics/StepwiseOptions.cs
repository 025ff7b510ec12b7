using System.Collections.Generic;

namespace Extreme.Statistics
{
    /// <summary>
    /// How a stepwise regression chooses the variables that enter and leave the model.
    /// </summary>
    public class StepwiseOptions
    {
        private StepwiseRegressionMethod method = StepwiseRegressionMethod.AllVariables;
        private StepwiseCriterion criterion = StepwiseCriterion.PValue;
        private double toEnterPValueThreshold = 0.05;
        private double toRemovePValueThreshold = 0.10;
        // The F statistics with 1 and many degrees of freedom at the same levels.
        private double toEnterStatisticThreshold = 3.84;
        private double toRemoveStatisticThreshold = 2.71;
        private IList<NumericalVariable> fixedVariables;

        /// <summary>Gets or sets how variables are added and removed.</summary>
        public StepwiseRegressionMethod Method
        {
            get { return method; }
            set { method = value; }
        }

        /// <summary>Gets or sets whether the thresholds are p-values or statistics.</summary>
        public StepwiseCriterion Criterion
        {
            get { return criterion; }
            set { criterion = value; }
        }

        /// <summary>Gets or sets the p-value below which a variable enters.</summary>
        public double ToEnterPValueThreshold
        {
            get { return toEnterPValueThreshold; }
            set { toEnterPValueThreshold = value; }
        }

        /// <summary>Gets or sets the p-value above which a variable leaves.</summary>
        public double ToRemovePValueThreshold
        {
            get { return toRemovePValueThreshold; }
            set { toRemovePValueThreshold = value; }
        }

        /// <summary>Gets or sets the statistic above which a variable enters.</summary>
        public double ToEnterStatisticThreshold
        {
            get { return toEnterStatisticThreshold; }
            set { toEnterStatisticThreshold = value; }
        }

        /// <summary>Gets or sets the statistic below which a variable leaves.</summary>
        public double ToRemoveStatisticThreshold
        {
            get { return toRemoveStatisticThreshold; }
            set { toRemoveStatisticThreshold = value; }
        }

        /// <summary>Gets or sets the variables that stay in the model whatever their statistics.</summary>
        public IList<NumericalVariable> FixedVariables
        {
            get { return fixedVariables; }
            set { fixedVariables = value; }
        }
    }
}
