using System;
using System.Data;

namespace Extreme.Statistics
{
    /// <summary>
    /// Base of the analysis-of-variance models: a numerical observation variable classified by
    /// one or more categorical factors, with the cells of the classification.
    /// </summary>
    public abstract class AnovaModel : UnivariateModel
    {
        private CellArray cells;
        private Factor[] factors;

        /// <summary>
        /// Initializes a model from the columns of a table; the ANOVA table has
        /// <paramref name="anovaTableRowCount"/> rows.
        /// </summary>
        protected AnovaModel(int anovaTableRowCount, DataTable dataTable, string observationColumn, string[] factorColumns)
            : base(new VariableCollection(dataTable, System.Globalization.CultureInfo.CurrentCulture), observationColumn, factorColumns, anovaTableRowCount) { }

        /// <summary>
        /// Initializes a model from variables; the ANOVA table has a row for each factor and each
        /// interaction, then the error and total rows.
        /// </summary>
        protected AnovaModel(NumericalVariable observationVariable, Variable[] factorVariables)
            : base(observationVariable, factorVariables, GetRowCount(factorVariables)) { }

        /// <summary>Initializes a model from the named variables of a collection.</summary>
        protected AnovaModel(VariableCollection variables, string observationColumn, string[] factorColumns)
            : base(variables, observationColumn, factorColumns, GetRowCount(factorColumns)) { }

        private static int GetRowCount(Array factors)
        {
            if (factors == null)
                throw new ArgumentNullException("factors");
            return (1 << factors.Length) - 1 + 2;
        }

        /// <summary>Gets the cells of the observations classified by the factors.</summary>
        protected CellArray Cells
        {
            get
            {
                if (cells == null)
                {
                    CategoricalVariable[] categorical = new CategoricalVariable[IndependentVariables.Count];
                    for (int i = 0; i < categorical.Length; i++)
                        categorical[i] = IndependentVariables[i].ToCategoricalVariable();
                    cells = new CellArray(DependentVariable, categorical);
                }
                return cells;
            }
        }

        /// <summary>Gets the factor at an index: its levels and their number.</summary>
        public Factor GetFactor(int index)
        {
            if (factors == null)
            {
                factors = new Factor[IndependentVariables.Count];
                for (int i = 0; i < factors.Length; i++)
                    factors[i] = new Factor(IndependentVariables[i].ToCategoricalVariable());
            }
            return factors[index];
        }

        /// <summary>
        /// Returns the log-likelihood of the model with normal errors at the estimated error
        /// variance SSE/n: -n/2 (ln(2 pi SSE/n) + 1).
        /// </summary>
        public override double GetLogLikelihood()
        {
            if (!Computed)
                throw CreateNotComputedException();
            double n = AnovaTable.TotalRow.DegreesOfFreedom + 1;
            return -0.5 * n * (Math.Log(2 * Math.PI * AnovaTable.ErrorRow.SumOfSquares / n) + 1);
        }

        /// <summary>The exception for a design whose cells hold different numbers of observations.</summary>
        protected static InvalidOperationException CreateUnbalancedDesignException()
        {
            return new InvalidOperationException(StringResources.GetString("anovaUnbalancedDesign"));
        }
    }

    /// <summary>
    /// A factor of an analysis of variance: a categorical variable and its levels.
    /// </summary>
    public class Factor
    {
        private readonly CategoricalVariable variable;

        /// <summary>Initializes a factor over the levels of a categorical variable.</summary>
        public Factor(CategoricalVariable variable)
        {
            if (variable == null)
                throw new ArgumentNullException("variable");
            this.variable = variable;
        }

        /// <summary>Gets the levels of the factor.</summary>
        public object[] Levels
        {
            get
            {
                object[] levels = new object[variable.Scale.Count];
                for (int i = 0; i < levels.Length; i++)
                    levels[i] = variable.Scale[i];
                return levels;
            }
        }

        /// <summary>Gets the number of levels.</summary>
        public int Count
        {
            get { return variable.Scale.Count; }
        }
    }
}
