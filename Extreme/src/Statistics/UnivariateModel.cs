using System;
using System.Linq;
using System.Data;
using Extreme.Statistics.Distributions;
using Extreme.Collections;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme.Statistics
{
  /// <summary>
  /// Provides a base class for linear statistical models with a single dependent variable.
  /// </summary>
  public abstract class UnivariateModel: Model
  {
    /// <summary>
    /// The default name of the intercept parameter.
    /// </summary>
    public const string DefaultInterceptParameterName = "Constant";
    #region Private fields

    /// <summary>
    /// The collection of model parameters.
    /// </summary>
    ParameterCollection parameters;

    /// <summary>
    /// The analysis of variance (ANOVA) table.
    /// </summary>
    AnovaTable anovaTable;
    #endregion

    #region Constructors

    /// <summary>
    /// Initializes a new instance of the <see cref="UnivariateModel" /> class.
    /// </summary>
    /// <param name="anovaTableRowCount">The number of rows in the ANOVA table.</param>
    protected UnivariateModel (int anovaTableRowCount)
      : base (1, int.MaxValue)
    {
      // The license is verified before any state is created, so an unlicensed caller gets no
      // partially built model.
      License.EnsureLicensed();

      // Every constructor chains to this one, so parameters and the ANOVA table always exist
      // regardless of how the inputs were given.
      parameters = new ParameterCollection (this);
      // The row count fixes the table's size, so derived classes must pass the number of rows they
      // will later set.
      anovaTable = new AnovaTable (anovaTableRowCount);
    }

    /// <summary>
    /// Initializes a new instance of the <see cref="UnivariateModel" /> class.
    /// </summary>
    /// <param name="dependentVariable">The dependent variable.</param>
    /// <param name="independentVariables">The independent variables.</param>
    /// <param name="anovaTableRowCount">The number of rows in the ANOVA table.</param>
    protected UnivariateModel (Variable dependentVariable,
                               Variable[] independentVariables,
                               int anovaTableRowCount)
      : this (anovaTableRowCount)
    {
      // Both arguments are checked before anything is added, so a null argument leaves the
      // variable collections empty.
      if (ReferenceEquals (dependentVariable, null))
        throw new ArgumentNullException ("dependentVariable");
      if (ReferenceEquals (independentVariables, null))
        throw new ArgumentNullException ("independentVariables");

      // The dependent variable is added before the independent variables. Null elements inside the
      // independent array are not checked here.
      DependentVariables.Add (dependentVariable);
      foreach (var independentVariable in independentVariables)
      {
        var v = IndependentVariables.Add (independentVariable);
      }
    }

    /// <summary>
    /// Initializes a new instance of the <see cref="UnivariateModel" /> class.
    /// </summary>
    /// <param name="variables">The variable collection used to look up the independent variables.</param>
    /// <param name="dependentVariable">The name of the dependent variable.</param>
    /// <param name="independentVariables">The names of the independent variables.</param>
    /// <param name="anovaTableRowCount">The number of rows in the ANOVA table.</param>
    protected UnivariateModel (VariableCollection variables,
                               string dependentVariable,
                               string[] independentVariables,
                               int anovaTableRowCount)
      : this (anovaTableRowCount)
    {
      // All three arguments are checked before any lookup in the variable collection.
      if (ReferenceEquals (variables, null))
        throw new ArgumentNullException ("variables");
      if (ReferenceEquals (independentVariables, null))
        throw new ArgumentNullException ("independentVariables");
      if (ReferenceEquals (dependentVariable, null))
        throw new ArgumentNullException ("dependentVariable");

      // Names are resolved through the collection's indexer in the order given.
      var v = DependentVariables.Add (variables[dependentVariable]);
      foreach (var variableName in independentVariables)
      {
        var v2 = IndependentVariables.Add (variables[variableName]);
      }
    }

    /// <summary>
    /// Initializes a new instance of the <see cref="UnivariateModel" /> class.
    /// </summary>
    /// <param name="dataFrame">The frame containing the data columns.</param>
    /// <param name="dependentVariable">The name of the dependent variable.</param>
    /// <param name="independentVariables">The names of the independent variables.</param>
    /// <param name="anovaTableRowCount">The number of rows in the ANOVA table.</param>
    protected UnivariateModel (IDataFrame dataFrame,
                               string dependentVariable,
                               string[] independentVariables,
                               int anovaTableRowCount)
      : this (anovaTableRowCount)
    {
      // Null checks come first; only the frame itself is stored by this constructor.
      if (ReferenceEquals (dataFrame, null))
        throw new ArgumentNullException ("dataFrame");
      if (ReferenceEquals (independentVariables, null))
        throw new ArgumentNullException ("independentVariables");
      if (ReferenceEquals (dependentVariable, null))
        throw new ArgumentNullException ("dependentVariable");

      this.dataFrame = dataFrame;
    }

    /// <summary>
    /// Initializes the specified data frame.
    /// </summary>
    /// <param name="dataFrame">The data frame.</param>
    /// <param name="formula">The formula specifying the model.</param>
    /// <param name="anovaTableRowCount">The number of rows in the ANOVA table.</param>
    protected UnivariateModel (IDataFrame dataFrame, string formula, int anovaTableRowCount)
      : this (anovaTableRowCount)
    {
      // The frame is checked before the formula is parsed. A formula without '~' throws a
      // FormatException from ParseFormula.
      if (ReferenceEquals (dataFrame, null))
        throw new ArgumentNullException ("dataFrame");

      string dependentVariable;
      string[] independentVariables;
      ParseFormula (formula, out dependentVariable, out independentVariables);

      this.dataFrame = dataFrame;
    }

    internal static void ParseFormula (string formula,
                                       out string dependentVariable,
                                       out string[] independentVariables)
    {
      // Splits a formula of the form "y ~ x1 + x2" into "y" and the array {"x1", "x2"}, trimming
      // whitespace around each name. A null formula fails here with a NullReferenceException from
      // Trim.
      formula = formula.Trim ();
      // The first '~' separates the dependent side from the independent side. Any later '~' stays
      // in the right-hand text and ends up inside a term name.
      var pos = formula.IndexOf ('~');
      if (pos < 0)
        throw new System.FormatException ("Error in formula.");

      dependentVariable = formula.Substring (0, pos).Trim ();
      formula = formula.Substring (pos + 1);
      // Split keeps empty pieces, so "y ~" yields a single empty name and "a + + b" yields an
      // empty middle entry.
      independentVariables = formula.Split ('+').Select (s => s.Trim ()).ToArray ();
    }
    #endregion

    #region Internal and protected methods

    /// <summary>
    /// Returns the number of observations that have been used to fit the model.
    /// </summary>
    /// <value>The number of observations in the sample.</value>
    public override int NumberOfObservations
    {
      get
      {
        // The observation count is the length of the dependent variable. Reading it with no
        // dependent variable set dereferences null.
        return DependentVariable.Length;
      }
    }

    /// <summary>
    /// Returns the log-likelihood of the model.
    /// </summary>
    /// <returns>The log-likelihood for the estimated parameters given the observed values.</returns>
    public abstract double GetLogLikelihood();

    /// <summary>
    /// Sets the Anova model row at the specified index.
    /// </summary>
    /// <param name="index">The index.</param>
    /// <param name="caption">The value for the  <see cref="AnovaTableRow.Caption" /> property.</param>
    /// <param name="degreesOfFreedom">The value for the  <see cref="AnovaTableRow.DegreesOfFreedom" /> property.</param>
    /// <param name="sumOfSquares">The value for the  <see cref="AnovaTableRow.SumOfSquares" /> property.</param>
    protected void SetAnovaModelRow (int index, string caption, double degreesOfFreedom, double sumOfSquares)
    {
      // The caller chooses the row index. The new row holds a reference to its owning table.
      anovaTable[index] = new AnovaModelRow (anovaTable, caption, degreesOfFreedom, sumOfSquares);
    }

    /// <summary>
    /// Sets the ANOVA row for a specific type at the specified index.
    /// </summary>
    /// <param name="rowType">The type of row to set.</param>
    /// <param name="caption">The value for the <see cref="AnovaTableRow.Caption" /> property.</param>
    /// <param name="degreesOfFreedom">The value for the <see cref="AnovaTableRow.DegreesOfFreedom" /> property.</param>
    /// <param name="sumOfSquares">The value for the <see cref="AnovaTableRow.SumOfSquares" /> property.</param>
    protected void SetAnovaRow (AnovaRowType rowType, string caption, double degreesOfFreedom, double sumOfSquares)
    {
      // Creates a row of the given type, which is stored at position 0 of the table.
      anovaTable[0] = new AnovaRow (anovaTable, caption, degreesOfFreedom, sumOfSquares, rowType);
    }
    #endregion

    #region Public properties

    /// <summary>
    /// Gets or sets the dependent variable of the model.
    /// </summary>
    /// <value>The dependent variable.</value>
    public NumericalVariable DependentVariable
    {
      get
      {
        // The getter allows at most one dependent variable: it returns null when none is set and
        // throws when there is more than one.
        if (DependentVariables.Count == 1)
          return (NumericalVariable)DependentVariables[0];
        if (DependentVariables.Count == 0)
          return null;
        throw new InvalidOperationException ();
      }
      set
      {
        // Replaces the dependent variable only when none is set or the value differs. Assigning
        // null clears the collection, after which the getter returns null.
        if (DependentVariables.Count == 0 || DependentVariables[0] != value)
        {
          DependentVariables.Clear ();
          if (!ReferenceEquals (value, null))
            DependentVariables.Add (value);
        }
      }
    }

    /// <summary>
    /// Gets the model parameters.
    /// </summary>
    /// <value>The collection of model parameters.</value>
    public ParameterCollection Parameters
    {
      get
      {
        return parameters;
      }
    }

    /// <summary>
    /// Gets the analysis of variance (ANOVA) table for the fitted model.
    /// </summary>
    /// <value>The analysis of variance (ANOVA) table.</value>
    /// <exception cref="System.InvalidOperationException">The model has not yet been fitted. Use Fit
    /// to fit it or Compute to compute it based on the given or already estimated parameters.</exception>
    public AnovaTable AnovaTable
    {
      get
      {
        // All fit statistics share this guard and throw until the model has been computed. The
        // properties below read from this table, so the guard runs once per chained call.
        if (!Computed)
          throw CreateNotComputedException ();
        return anovaTable;
      }
    }

    /// <summary>
    /// Gets the number of degrees of freedom.
    /// </summary>
    /// <value>The number of degrees of freedom.</value>
    /// <exception cref="System.InvalidOperationException">The model has not yet been fitted. Use Fit
    /// to fit it or Compute to compute it based on the given or already estimated parameters.</exception>
    public int DegreesOfFreedom
    {
      get
      {
        if (!Computed)
          throw CreateNotComputedException ();
        // The total row's degrees of freedom are stored as a double; the cast truncates toward
        // zero.
        return (int)AnovaTable.TotalRow.DegreesOfFreedom;
      }
    }

    /// <summary>
    /// Gets the residual sum of squares (SSE).
    /// </summary>
    /// <value>The sum of the squared errors.</value>
    /// <exception cref="System.InvalidOperationException">The model has not yet been fitted. Use Fit
    /// to fit it or Compute to compute it based on the given or already estimated parameters.</exception>
    public virtual double ResidualSumOfSquares
    {
      get
      {
        if (!Computed)
          throw CreateNotComputedException ();
        return AnovaTable.ErrorRow.SumOfSquares;
      }
    }

    /// <summary>
    /// Gets the standard error (s).
    /// </summary>
    /// <value>The standard deviation of the residuals.</value>
    /// <exception cref="System.InvalidOperationException">The model has not yet been fitted. Use Fit
    /// to fit it or Compute to compute it based on the given or already estimated parameters.</exception>
    public double StandardError
    {
      get
      {
        if (!Computed)
          throw CreateNotComputedException ();
        // The standard error is the square root of the error mean square, so a mean square of 4
        // gives 2.
        return Math.Sqrt (AnovaTable.ErrorRow.MeanSquare);
      }
    }

    /// <summary>
    /// Gets the coefficient of determination.
    /// </summary>
    /// <value>The R squared.</value>
    /// <exception cref="System.InvalidOperationException">The model has not yet been fitted. Use Fit
    /// to fit it or Compute to compute it based on the given or already estimated parameters.</exception>
    public double RSquared
    {
      get
      {
        if (!Computed)
          throw CreateNotComputedException ();
        // R² is the model sum of squares over the total sum of squares. For example, a model SS of
        // 80 and a total SS of 100 give 0.8. A total SS of zero makes this a floating-point
        // division by zero, so the result is NaN or infinity rather than an exception.
        return AnovaTable.CompleteModelRow.SumOfSquares / AnovaTable.TotalRow.SumOfSquares;
      }
    }

    /// <summary>
    /// Gets the Akaike information criterion.
    /// </summary>
    /// <value>The value of the Akaike information criterion.</value>
    /// <exception cref="System.InvalidOperationException">The model has not yet been fitted. Use Fit
    /// to fit it or Compute to compute it based on the given or already estimated parameters.</exception>
    public virtual double GetAkaikeInformationCriterion ()
    {
      if (!Computed)
        throw CreateNotComputedException ();

      // AIC = 2k - 2·lnL, where k is the number of entries in Parameters. For example, 3
      // parameters and a log-likelihood of -50 give 2·(3 + 50) = 106. Lower values are better when
      // comparing models fitted to the same data.
      return 2.0 * (Parameters.Count - GetLogLikelihood ());
    }

    /// <summary>
    /// Gets the Bayesian information criterion.
    /// </summary>
    /// <value>The value of the Bayesian information criterion.</value>
    /// <exception cref="System.InvalidOperationException">The model has not yet been fitted. Use Fit
    /// to fit it or Compute to compute it based on the given or already estimated parameters.</exception>
    public virtual double GetBayesianInformationCriterion ()
    {
      if (!Computed)
        throw CreateNotComputedException ();

      // BIC = -2·lnL + k·ln(n), with n taken as the length of the dependent variable. For example,
      // lnL = -50, k = 3 and n = 20 give 100 + 3·ln 20 ≈ 108.99. The ln(n) factor penalizes extra
      // parameters more heavily than AIC once n exceeds about 7.
      return -2.0 * GetLogLikelihood () +
        Parameters.Count * Math.Log (DependentVariable.Length);
    }

    /// <summary>
    /// Gets the adjusted R squared, which is preferable for comparing models with different numbers
    /// of terms, since it corrects for the number of terms in the model.
    /// </summary>
    /// <value>The adjusted R squared value.</value>
    /// <exception cref="System.InvalidOperationException">The model has not yet been fitted. Use Fit
    /// to fit it or Compute to compute it based on the given or already estimated parameters.</exception>
    public virtual double AdjustedRSquared
    {
      get
      {
        if (!Computed)
          throw CreateNotComputedException ();

        var rsqr = this.RSquared;
        // Scales the unexplained share by total df over error df: 1 - (1 - R²)·dfTotal/dfError.
        // For example, R² = 0.8 with 19 total and 16 error degrees of freedom gives 1 - 0.2·19/16
        // = 0.7625. The value can fall below zero when the fit is poor relative to the number of
        // terms.
        return 1.0 - (1.0 - rsqr) * DegreesOfFreedom / AnovaTable.ErrorRow.DegreesOfFreedom;
      }
    }

    /// <summary>
    /// Gets the F statistic.
    /// </summary>
    /// <value>The F value.</value>
    /// <exception cref="System.InvalidOperationException">The model has not yet been fitted. Use Fit
    /// to fit it or Compute to compute it based on the given or already estimated parameters.</exception>
    public double FStatistic
    {
      get
      {
        if (!Computed)
          throw CreateNotComputedException ();

        return this.AnovaTable.CompleteModelRow.FStatistic;
      }
    }

    /// <summary>
    /// Gets the probability P(F-Statistic is larger than or equal to the absolute values in
    /// this sample, given that the absolute values come from a population with zero mean).
    /// </summary>
    /// <value>The probability value.</value>
    /// <exception cref="System.InvalidOperationException">The model has not yet been fitted. Use Fit
    /// to fit it or Compute to compute it based on the given or already estimated parameters.</exception>
    public double PValue
    {
      get
      {
        if (!Computed)
          throw CreateNotComputedException ();

        return AnovaTable.CompleteModelRow.PValue;
      }
    }
    #endregion
  }

}
