using System;
using System.Data;
using Extreme.Mathematics;

namespace Extreme.Statistics.Multivariate
{
    /// <summary>
    /// Base of the models of several numerical variables taken together; the variables are the
    /// model's dependent variables.
    /// </summary>
    public abstract class MultivariateModel : Model
    {
        /// <summary>Initializes a model of the named variables of a collection.</summary>
        protected MultivariateModel(VariableCollection data, string[] variableNames)
            : base(int.MaxValue, 0)
        {
            if (data == null)
                throw new ArgumentNullException("data");
            if (variableNames == null)
                throw new ArgumentNullException("variableNames");
            foreach (string name in variableNames)
                DependentVariables.Add(data[name]);
        }

        /// <summary>Initializes a model of the named columns of a table.</summary>
        protected MultivariateModel(DataTable data, string[] variableNames)
            : this(new VariableCollection(data, System.Globalization.CultureInfo.CurrentCulture), variableNames) { }

        /// <summary>Initializes a model of the columns of a matrix.</summary>
        protected MultivariateModel(Matrix data)
            : this(data, null) { }

        /// <summary>
        /// Initializes a model of the columns of a matrix; a model that is given only a
        /// correlation or covariance matrix passes no data and keeps that matrix itself.
        /// </summary>
        protected MultivariateModel(Matrix data, Matrix correlationMatrix)
            : base(int.MaxValue, 0)
        {
            if (data != null)
                for (int j = 0; j < data.ColumnCount; j++)
                    DependentVariables.Add(new NumericalVariable(data.GetColumn(j)));
        }

        /// <summary>Initializes a model of the given variables.</summary>
        protected MultivariateModel(NumericalVariable[] variables)
            : base(int.MaxValue, 0)
        {
            if (variables == null)
                throw new ArgumentNullException("variables");
            foreach (NumericalVariable variable in variables)
                DependentVariables.Add(variable);
        }

        /// <summary>Gets the number of observations of the variables.</summary>
        public override int NumberOfObservations
        {
            get { return DependentVariables.Count == 0 ? 0 : DependentVariables[0].Length; }
        }
    }

    /// <summary>
    /// One factor of a <see cref="FactorAnalysis"/>: its loadings and the variance it explains.
    /// </summary>
    public class Factor
    {
        private readonly FactorAnalysis analysis;
        private readonly int index;
        private readonly bool rotated;

        internal Factor(FactorAnalysis analysis, int index, bool rotated)
        {
            this.analysis = analysis;
            this.index = index;
            this.rotated = rotated;
        }

        /// <summary>Gets the loadings of the variables on the factor.</summary>
        public Vector Loadings
        {
            get { return (rotated ? analysis.RotatedLoadingsMatrix : analysis.LoadingsMatrix).GetColumn(index); }
        }

        /// <summary>Gets the variance the factor explains.</summary>
        public double Variance
        {
            get { return analysis.variances[index]; }
        }

        /// <summary>Gets the share of the total variance the factor explains.</summary>
        public double VarianceProportion
        {
            get { return analysis.varianceProportions[index]; }
        }

        /// <summary>Gets the share of the total variance this factor and the ones before it explain.</summary>
        public double CumulativeVarianceProportion
        {
            get { return analysis.cumulativeVarianceProportions[index]; }
        }
    }
}
