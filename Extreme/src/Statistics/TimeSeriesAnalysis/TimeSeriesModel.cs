using System;
using Extreme.Mathematics;

namespace Extreme.Statistics.TimeSeriesAnalysis
{
    /// <summary>
    /// Base of the models of one time series: the series is the model's dependent variable.
    /// </summary>
    public abstract class TimeSeriesModel : Model
    {
        /// <summary>Initializes a model of the given series.</summary>
        protected TimeSeriesModel(NumericalVariable variable)
            : base(1, 0)
        {
            if (variable == null)
                throw new ArgumentNullException("variable");
            DependentVariables.Add(variable);
        }

        private ParameterCollection parameters;

        /// <summary>Gets the model parameters.</summary>
        public ParameterCollection Parameters
        {
            get
            {
                if (parameters == null)
                    parameters = new ParameterCollection(this);
                return parameters;
            }
        }

        /// <summary>Gets the series the model describes.</summary>
        public NumericalVariable DependentVariable
        {
            get { return (NumericalVariable)DependentVariables[0]; }
        }

        /// <summary>Gets the number of observations in the series.</summary>
        public override int NumberOfObservations
        {
            get { return DependentVariable.Length; }
        }

        /// <summary>Returns the log-likelihood of the fitted model.</summary>
        public abstract double GetLogLikelihood();

        /// <summary>Returns Akaike's information criterion of the fitted model.</summary>
        public abstract double GetAkaikeInformationCriterion();

        /// <summary>Returns the Bayesian information criterion of the fitted model.</summary>
        public abstract double GetBayesianInformationCriterion();

        /// <summary>Returns forecasts of the series for the given number of steps.</summary>
        public abstract Vector Forecast(int steps);
    }
}
