/*
 * Fits a linear regression of one numerical response on numerical predictors, by ordinary,
 * weighted or ridge least squares or by stepwise selection, and derives fit statistics, influence
 * diagnostics and predictions from the result. ComputeModel first loads the design matrix and the
 * response, either from a data frame or from variables, optionally centering and scaling them. It
 * then runs either ComputeLeastSquares or ComputeStepwise. Both fitting paths leave their results
 * in shared fields (observations, residuals, leverage, covarianceMatrix, residualStandardError,
 * degreesOfFreedom) and fill Parameters and the ANOVA rows. The diagnostic and prediction members
 * read those fields and refuse to run before the model is computed, and cached derived values are
 * dropped whenever the design is rebuilt.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Data;
using System.Text;
using System.Threading;

using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;
using Extreme.Statistics.Distributions;
using Extreme.Statistics.Tests;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme.Statistics
{
    /// <include file='doc/Statistics/LinearRegressionModel.xml' path='LinearRegressionModel/class/*' />
    public class LinearRegressionModel : UnivariateModel
    {
        #region Private fields

        /// <summary>
        /// Created lazily by the StepwiseOptions property. When it is null, or its Method is
        /// AllVariables, ComputeModel takes the plain least squares path.
        /// </summary>
        private StepwiseOptions stepwiseOptions;
        /// <summary>
        /// Upper bound on add/remove passes in SelectVariables; ComputeStepwise sets it to four
        /// times the predictor count before selection starts.
        /// </summary>
        int maxSteps;
        bool noIntercept;
        NumericalVariable responseVariable;
        double ridgeParameter;
        /// <summary>
        /// True when the design matrix holds an explicit column of ones at index 0 for the
        /// intercept. When predictors are standardized with an intercept, no such column is stored
        /// and the intercept is recovered after the fit instead.
        /// </summary>
        bool hasConstantColumn;
        /// <summary>
        /// Per-observation weights; null means every observation counts with weight 1.
        /// </summary>
        DenseVector weights;
        /// <summary>
        /// Design matrix, one row per observation. After standardization its predictor columns are
        /// centered (when there is an intercept) and divided by columnScales.
        /// </summary>
        DenseMatrix observations;
        DenseVector responseValues;
        DenseVector residuals;
        DenseVector predictedValues;
        /// <summary>
        /// Divisors applied to each predictor column during standardization, used again to bring
        /// coefficients, covariances and the sum-of-squares matrix back to the original units.
        /// </summary>
        DenseVector columnScales;
        DenseVector columnMeans;
        /// <summary>
        /// Mean subtracted from the response before fitting when standardizing with an intercept;
        /// it is added back to the predicted values and used to recover the intercept.
        /// </summary>
        double responseMean;
        double responseScale;
        /// <summary>
        /// Leverage (hat value) of each observation, filled by the fitting path and read by every
        /// residual diagnostic below.
        /// </summary>
        DenseVector leverage;
        DenseVector varianceInflationFactors;
        SymmetricMatrix sumOfSquaresMatrix;
        /// <summary>
        /// Covariance matrix of the estimated parameters after a fit, in parameter order with the
        /// intercept first when present.
        /// </summary>
        SymmetricMatrix covarianceMatrix;
        SymmetricMatrix correlationMatrix;
        /// <summary>
        /// Sum of the weights, or the row count when unweighted; used for the intercept variance
        /// and by GetCovarianceMatrix.
        /// </summary>
        double totalWeight;
        double residualStandardError;
        /// <summary>
        /// Residual degrees of freedom: observation count minus the number of estimated parameters.
        /// </summary>
        int degreesOfFreedom;
        string interceptName = "Constant";
        /// <summary>
        /// Defaults to true; ComputeModel switches it off whenever stepwise selection is requested.
        /// </summary>
        bool standardize = true;
        Vector summaryValues;

        #endregion

        #region Constructors

        /// <summary>
        /// Creates a new linear model.
        /// </summary>
        /// <param name="data">The <see cref="VariableCollection" /> containing the variables.</param>
        /// <param name="dependentVariable">The name of the variable to be estimated.</param>
        /// <param name="independentVariables">The names of the independent variables.</param>
        /// 
        public LinearRegressionModel(VariableCollection data,
            string dependentVariable, params string[] independentVariables)
            : base(data, dependentVariable, independentVariables, 3)
        {
            responseVariable = (NumericalVariable)DependentVariables[0];
        }

        /// <summary>
        /// Creates a new linear model.
        /// </summary>
        /// <param name="data">The <see cref="IDataFrame" /> containing the variables.</param>
        /// <param name="dependentVariable">The name of the variable to be estimated.</param>
        /// <param name="independentVariables">The names of the independent variables.</param>
        /// 
        public LinearRegressionModel(IDataFrame data,
            string dependentVariable, params string[] independentVariables)
            : base(data, dependentVariable, independentVariables, 3)
        {
            // The data frame constructors set YF, which makes ComputeModel read the design through
            // LoadFromDataFrame rather than from the variable collections.
            this.YF =
                ModelColumns.Create(data, dependentVariable, independentVariables, false, null);
        }

        /// <summary>
        /// Creates a new linear model.
        /// </summary>
        /// <param name="data">The <see cref="IDataFrame" /> containing the variables.</param>
        /// <param name="formula">The formula that specifies the dependent and independent variables.</param>
        /// 
        public LinearRegressionModel(IDataFrame data,
            string formula)
            : base(data, formula, 3)
        {
            string dependentName;
            string[] independentNames;
            // Splits the formula into the response name and the predictor names, which are then
            // used exactly as in the name-based constructor.
            UnivariateModel.ParseFormula(formula, out dependentName, out independentNames);
            this.YF =
                ModelColumns.Create(data, dependentName, independentNames, false, null);
        }


		/// <summary>
		/// Initializes a new instance of the <see cref="LinearRegressionModel" /> class with the specified
		/// <see cref="System.Data.DataTable">DataTable</see> containing all the data, and the names
        /// of the variables.
		/// </summary>
		/// <param name="data">The <see cref="System.Data.DataTable">DataTable</see> containing the data
        /// set.</param>
        /// <param name="dependentVariable">The name of the dependent variable.</param>
        /// <param name="independentVariables">The names of the independent variables.</param>
		public LinearRegressionModel(DataTable data,
            string dependentVariable, params string[] independentVariables)
            : base(3)
        {
            if (ReferenceEquals(data, null)) throw new ArgumentNullException("data");

            // Each named column is wrapped as a numerical variable; the response becomes the
            // single dependent variable and is also kept in responseVariable.
            DependentVariables.Add(responseVariable = new NumericalVariable(data.Columns[dependentVariable]));
            foreach (string name in independentVariables)
            {
                IndependentVariables.Add(new NumericalVariable(data.Columns[name]));
            }
        }

        /// <summary>
        /// Creates a new linear model.
        /// </summary>
        /// <param name="dependentData">The values of the dependent variable.</param>
        /// <param name="independentData">The independent data collected in a matrix.
        /// Each column of the matrix contains the values of a single independent variable.</param>
        public LinearRegressionModel(Vector dependentData,
            Matrix independentData)
            : base(new NumericalVariable("Y", dependentData), new NumericalVariable[0], 3)
        {
            if (ReferenceEquals(dependentData, null)) throw new ArgumentNullException("dependentData");
            if (ReferenceEquals(independentData, null)) throw new ArgumentNullException("independentData");
            responseVariable = (NumericalVariable)DependentVariables[0];
            // Each matrix row is one observation, so the response length must equal the row count.
            if (dependentData.Length != independentData.RowCount) throw new DimensionMismatchException();

            // Predictor columns are named X1, X2, … in column order; a three-column matrix gives
            // X1, X2 and X3.
            int index = 1;
            foreach (Vector column in independentData.Columns)
            {
                IndependentVariables.Add(new NumericalVariable(
                    String.Format(CultureInfo.CurrentCulture, "X{0}", index), column));
                index++;
            }
        }

        /// <summary>
        /// Creates a new linear model.
        /// </summary>
        /// <param name="dependentVariable">The variable whose values we want to estimate.</param>
        /// <param name="independentVariables">The external factors that we can measure.</param>
        public LinearRegressionModel(NumericalVariable dependentVariable,
            params NumericalVariable[] independentVariables)
            : base(dependentVariable, independentVariables, 3)
        {
            if (ReferenceEquals(dependentVariable, null)) throw new ArgumentNullException("dependentVariable");
            responseVariable = dependentVariable;
        }
        #endregion

        #region Stepwise regression options

        /// <summary>
        /// Gets or sets the <see cref="StepwiseOptions" /> to be used for stepwise regression.
        /// </summary>
        public StepwiseOptions StepwiseOptions
        {
            get
            {
                // Reading this property is enough to create an options object. Because
                // ComputeModel tests the field, the next fit then follows the stepwise path unless
                // the new object's Method is AllVariables. CompareExchange makes concurrent first
                // reads agree on one instance.
                if (ReferenceEquals(stepwiseOptions, null))
                    Interlocked.CompareExchange(ref stepwiseOptions, new StepwiseOptions(), null);
                return stepwiseOptions;
            }
            set { stepwiseOptions = value; }
        }
        #endregion

        #region Model computation

        /// <summary>
        /// Sweeps the matrix on the pivot into result. With pivot value p, pivot-row entry r and
        /// pivot-column entry c, the pivot becomes 1/p, the pivot row r/p, the pivot column −c/p
        /// and every other entry a − c·r/p. Sweeping the same pivot twice restores the matrix: p =
        /// 2 becomes 1/2 and then 2 again, which is how SelectVariables takes a variable back out.
        /// A zero pivot gives non-finite entries.
        /// </summary>
        private void Sweep(ref DenseMatrix matrix, int pivot, ref DenseMatrix result)
        {
            double pivotInverse = 1.0 / matrix[pivot, pivot];

            for (int row = 0; row < matrix.RowCount; row++)
            {
                for (int column = 0; column < matrix.ColumnCount; column++)
                {
                    if (row != pivot && column != pivot)
                        result[row, column] = matrix[row, column] - pivotInverse * matrix[row, pivot] * matrix[pivot, column];
                    else if (row == pivot && column != pivot)
                        result[pivot, column] = pivotInverse * matrix[pivot, column];
                    else if (row != pivot && column == pivot)
                        result[row, pivot] = -pivotInverse * matrix[row, pivot];
                    else
                        result[pivot, pivot] = pivotInverse;
                }
            }

            // Both arguments are passed by ref, so the swap leaves the swept matrix in the
            // caller's first variable and turns the old storage into the next scratch buffer.
            // Callers keep passing the same two buffers and always read the current state from the
            // first.
            DenseMatrix temp = matrix;
            matrix = result;
            result = temp;
        }

        /// <summary>
        /// Fills correlations, which must start at zero, with the correlation matrix of the
        /// predictor columns of x, with the response in the last row and column. It also returns
        /// the predictor means and standard deviations. Means and cross products are updated one
        /// observation at a time, weighted by the weights field, which must be non-null here.
        /// </summary>
        private void ComputeCorrelations(DenseMatrix x, DenseVector means, DenseVector standardDeviations, DenseMatrix correlations, out double responseStandardDeviation)
        {
            int variableCount = IndependentVariables.Count;
            int observationCount = DependentVariable.Length;

            for (int j = 0; j < variableCount; j++)
            {
                // The first observation seeds the running means, so the loop starts at the second
                // row.
                means[j] = x[0, j];
            }

            double yMean = responseValues[0];
            double weightSum = weights[0];

            for (int i = 1; i < x.RowCount; i++)
            {
                double weight = weights[i];
                weightSum = weightSum + weight;
                // w·(1 − w/W) equals w·W_prev/W, the weight with which a new point's deviation
                // from the old mean adds to the centered cross products. With unit weights at the
                // second row W = 2 and the factor is 0.5, so a deviation d adds d²/2, the sum of
                // squares of two points about their mean.
                double factor = weight * (1.0 - weight / weightSum);

                double yDeviation = responseValues[i] - yMean;
                for (int j = 0; j < variableCount; j++)
                {
                    // Deviations use the means as they stood before this observation. means[j]
                    // moves only after every product involving column j has been added, and
                    // columns k > j are updated later in the same pass, so each product sees old
                    // means.
                    double deviation = x[i, j] - means[j];
                    for (int k = j; k < variableCount; k++)
                        correlations[j, k] += deviation * (x[i, k] - means[k]) * factor;

                    correlations[j, variableCount] += deviation * yDeviation * factor;

                    means[j] += deviation * weight / weightSum;
                }

                correlations[variableCount, variableCount] += yDeviation * yDeviation * factor;
                yMean += yDeviation * weight / weightSum;
            }

            for (int j = 0; j < variableCount; j++)
            {
                // The standard deviations divide by observationCount − 1 whatever the weights.
                standardDeviations[j] = Math.Sqrt(correlations[j, j] / (observationCount - 1));
            }

            responseStandardDeviation = Math.Sqrt(correlations[variableCount, variableCount] / (observationCount - 1));

            for (int j = 0; j < variableCount; j++)
            {
                // Dividing S_jk by (n−1)·sd_j·sd_k is the same as dividing by √(S_jj·S_kk). This
                // turns each centered cross product into a correlation, which is mirrored into the
                // lower triangle.
                double scale = (observationCount - 1) * standardDeviations[j];
                for (int k = j; k < variableCount; k++)
                    correlations[k, j] = correlations[j, k] = correlations[j, k] / (scale * standardDeviations[k]);

                correlations[variableCount, j] = correlations[j, variableCount] = correlations[j, variableCount] / (scale * responseStandardDeviation);
            }

            // The response diagonal is set to 1 last, because its raw sum of squares was needed
            // for responseStandardDeviation above.
            correlations[variableCount, variableCount] = 1.0;
        }

        /// <summary>
        /// Returns the selected variable indexes in parameter order. If there is an intercept, -1
        /// comes first and stands for it. The correlation matrix is swept, and on return the
        /// caller's reference holds the swept matrix, whose bottom right entry is the fraction of
        /// response variance left unexplained.
        /// </summary>
        private List<int> SelectVariables(ref DenseMatrix correlations, StepwiseRegressionMethod method)
        {
            int responseIndex = IndependentVariables.Count;
            int observationCount = DependentVariable.Length;

            int variableCount = IndependentVariables.Count;
            DenseMatrix work = Matrix.Create(correlations.RowCount, correlations.ColumnCount);

            // Every predictor starts Excluded. Fixed predictors are marked afterwards and are
            // never considered for entry or removal.
            VariableStatus[] status = ArrayHelpers.Create<VariableStatus>(variableCount, index => VariableStatus.Excluded);
            double[] enterStatistics = new double[variableCount];
            double[] removeStatistics = new double[variableCount];

            // parameterCount counts the intercept, when present, plus every predictor swept in; it
            // sets the degrees of freedom of the F tests.
            int parameterCount = noIntercept ? 0 : 1;
            List<int> selected = new List<int>();

            if (!noIntercept)
            {
                selected.Add(-1);
            }

            // The backward methods start from the full model by sweeping every predictor in.
            if (method == StepwiseRegressionMethod.BackwardElimination || method == StepwiseRegressionMethod.BackwardStepwise)
            {
                for (int i = 0; i < variableCount; i++)
                {
                    Sweep(ref correlations, i, ref work);
                    status[i] = VariableStatus.Included;
                    selected.Add(i);
                }
                parameterCount += variableCount;
            }

            // Thresholds are either p-values or F statistic values, depending on the criterion.
            double enterThreshold = stepwiseOptions.Criterion == StepwiseCriterion.PValue
                ? stepwiseOptions.ToEnterPValueThreshold
                : stepwiseOptions.ToEnterStatisticThreshold;
            double removeThreshold = stepwiseOptions.Criterion == StepwiseCriterion.PValue
                ? stepwiseOptions.ToRemovePValueThreshold
                : stepwiseOptions.ToRemoveStatisticThreshold;
            bool usePValues = stepwiseOptions.Criterion == StepwiseCriterion.PValue;

            // For the forward methods, fixed predictors are swept in at once; the backward methods
            // already swept them in above. A variable that is not among the predictors throws
            // KeyNotFoundException.
            if (stepwiseOptions.FixedVariables != null)
            {
                foreach (NumericalVariable variable in stepwiseOptions.FixedVariables)
                {
                    int index = IndependentVariables.IndexOf(variable);
                    if (index < 0) throw new KeyNotFoundException();
                    status[index] = VariableStatus.Fixed;

                    if (method != StepwiseRegressionMethod.BackwardElimination && method != StepwiseRegressionMethod.BackwardStepwise)
                    {
                        selected.Add(index);
                        Sweep(ref correlations, index, ref work);
                    }
                }
            }

            // Each pass removes at most one predictor or, if none qualifies for removal, enters at
            // most one. It stops when neither qualifies or after maxSteps passes.
            for (int step = 0; step < maxSteps; step++)
            {
                // In the swept correlation matrix, the response diagonal is the fraction of
                // response variance left unexplained by the swept predictors, starting at 1.
                double unexplained = correlations[responseIndex, responseIndex];

                double bestRemoveStatistic = removeThreshold;
                int toRemove = -1;

                double bestEnterStatistic = enterThreshold;
                int toEnter = -1;

                // Entering a predictor would use one more parameter, hence the extra −1 in its
                // degrees of freedom.
                int enterDegreesOfFreedom = observationCount - parameterCount - 1;
                int removeDegreesOfFreedom = observationCount - parameterCount;

                for (int i = 0; i < responseIndex; i++)
                {
                    // For an excluded predictor this is the drop in the unexplained fraction if it
                    // were swept in. For an included one, the swept entries give the rise if it
                    // were swept out, with the sign flipped, hence Math.Abs below.
                    double reduction = correlations[responseIndex, i] * correlations[i, responseIndex] / correlations[i, i];

                    switch (status[i])
                    {
                        case VariableStatus.Included:
                            if (method != StepwiseRegressionMethod.ForwardSelection)
                            {
                                // Partial F for dropping: removeDF · increase / unexplained. With
                                // p-values it is replaced by the upper tail of F(1, removeDF).
                                double statistic = removeDegreesOfFreedom * Math.Abs(reduction) / unexplained;
                                if (usePValues) statistic = new FDistribution(1.0, removeDegreesOfFreedom).SurvivorDistributionFunction(statistic);
                                removeStatistics[i] = statistic;
                                // The XOR flips the comparison for p-values. With statistics, the
                                // smallest F below the threshold is kept; with p-values, the
                                // largest p at or above it. For example, with a removal threshold
                                // of 0.1, candidates with p 0.15 and 0.3 both qualify and 0.3 is
                                // removed.
                                if (usePValues ^ statistic < bestRemoveStatistic)
                                {
                                    bestRemoveStatistic = statistic;
                                    toRemove = i;
                                }
                            }
                            break;
                        case VariableStatus.Excluded:
                            if (method != StepwiseRegressionMethod.BackwardElimination)
                            {
                                // Partial F for entering: enterDF · reduction / (unexplained −
                                // reduction), the denominator being the unexplained fraction after
                                // entry.
                                double statistic = enterDegreesOfFreedom * reduction / (unexplained - reduction);
                                if (usePValues) statistic = new FDistribution(1.0, enterDegreesOfFreedom).SurvivorDistributionFunction(statistic);
                                enterStatistics[i] = statistic;
                                // Here the largest F above the threshold wins, or with p-values
                                // the smallest p at or below it.
                                if (usePValues ^ statistic > bestEnterStatistic)
                                {
                                    bestEnterStatistic = statistic;
                                    toEnter = i;
                                }
                            }
                            break;
                        default:
                            break;
                    }
                }

                // Removal takes priority over entry in the same pass, and sweeping the pivot again
                // undoes its entry.
                if (toRemove >= 0)
                {
                    status[toRemove] = VariableStatus.Excluded;
                    Sweep(ref correlations, toRemove, ref work);
                    parameterCount--;
                    selected.Remove(toRemove);
                }
                else if (toEnter >= 0)
                {
                    status[toEnter] = VariableStatus.Included;
                    Sweep(ref correlations, toEnter, ref work);
                    parameterCount++;
                    selected.Add(toEnter);
                }
                else
                {
                    break;
                }
            }

            return selected;
        }

        /// <summary>
        /// Fits the stepwise model from the correlations of the non-constant predictor columns. It
        /// selects predictors, turns the swept standardized coefficients back into original units,
        /// builds the parameter covariance, residuals and leverage, and fills Parameters and the
        /// ANOVA rows. It expects stepwiseOptions set, standardize off and, with an intercept, a
        /// column of ones at index 0 of observations, as ComputeModel and BuildObservations
        /// arrange.
        /// </summary>
        private void ComputeStepwise()
        {
            StepwiseRegressionMethod method = stepwiseOptions.Method;

            int observationCount = DependentVariable.Length;
            int variableCount = IndependentVariables.Count;
            int first = noIntercept ? 0 : 1;

            maxSteps = 4 * variableCount;

            DenseMatrix x = observations;

            // With an intercept the constant first column is dropped, leaving only the predictors;
            // with 5 predictors, columns 1 to 5 are kept.
            if (!noIntercept) x = (DenseMatrix)x.GetSubmatrix(0, observationCount - 1, 1, variableCount);

            double responseStandardDeviation = DependentVariable.StandardDeviation;

            // Null weights are replaced by ones and stored in the field, so later calls see unit
            // weights instead of null.
            if (weights == null)
                weights = Vector.CreateConstant(responseValues.Length, 1).ToDenseVector();

            DenseVector means = Vector.Create(variableCount);
            DenseVector standardDeviations = Vector.Create(variableCount);
            DenseMatrix correlations = Matrix.Create(variableCount + 1, variableCount + 1);

            // The out argument replaces the response standard deviation read above with the one
            // computed alongside the correlations.
            ComputeCorrelations(x, means, standardDeviations, correlations, out responseStandardDeviation);

            List<int> selected = SelectVariables(ref correlations, method);

            int selectedCount = selected.Count;

            int responseIndex = variableCount;
            // Unexplained fraction left after the selected predictors have been swept in.
            double unexplained = correlations[responseIndex, responseIndex];

            // selectedCount includes the intercept marker −1 when present, so this is n minus the
            // number of fitted parameters.
            degreesOfFreedom = observations.RowCount - selectedCount;
            covarianceMatrix = Matrix.CreateSymmetric(selectedCount);
            DenseVector coefficients = Vector.Create(selectedCount);

            residuals = responseValues.ToDenseVector();

            if (selectedCount > 0)
            {
                if (!noIntercept)
                {
                    // unexplained × population variance equals RSS/n, so this starts the intercept
                    // variance at s²/n, the variance of the response mean; the slope terms are
                    // added in the loop below.
                    covarianceMatrix[0, 0] = unexplained * DependentVariable.PopulationVariance / degreesOfFreedom;
                    // The intercept starts at the response mean and loses coefficient·mean for
                    // each selected predictor, giving ȳ − Σ b·x̄.
                    coefficients[0] = DependentVariable.Mean;
                }

                // unexplained·Var(y)/df equals s²/(n−1), the factor that converts
                // inverse-correlation entries into coefficient covariances.
                double varianceScale = unexplained * DependentVariable.Variance / degreesOfFreedom;

                for (int i = first; i < selected.Count; i++)
                {
                    int variable = selected[i];

                    // For a swept-in predictor, the entry in the response column is its
                    // standardized coefficient. Multiplying by sd_y/sd_x gives the slope in
                    // original units; for example, 0.5 × 10/2 = 2.5.
                    double coefficient = correlations[variable, responseIndex] * responseStandardDeviation / standardDeviations[variable];
                    coefficients[i] = coefficient;

                    if (!noIntercept)
                    {
                        coefficients[0] -= coefficient * means[variable];
                    }

                    // Residuals start as the response and lose each slope times its column; the
                    // intercept is subtracted after the loop.
                    residuals.AddScaledInPlace(-coefficient, x.GetColumn(variable));

                    for (int j = first; j <= i; j++)
                    {
                        int other = selected[j];

                        // Only the lower triangle j ≤ i is filled, from the swept
                        // inverse-correlation entry of each pair of selected predictors.
                        covarianceMatrix[i, j] = varianceScale * correlations[variable, other] / (standardDeviations[variable] * standardDeviations[other]);

                        if (!noIntercept)
                        {
                            // These add Σ x̄_i·x̄_j·Cov(b_i, b_j) to the intercept variance,
                            // counting each off-diagonal pair twice.
                            if (i == j)
                                covarianceMatrix[0, 0] += means[variable] * means[variable] * covarianceMatrix[i, i];
                            else
                                covarianceMatrix[0, 0] += 2 * means[variable] * means[other] * covarianceMatrix[i, j];
                        }
                    }
                }

                if (!noIntercept)
                {
                    residuals.SubtractInPlace(
                        Vector.CreateConstant(residuals.Length, coefficients[0]));
                }
            }

            double residualSumOfSquares = residuals.NormSquared();
            residualStandardError = Math.Sqrt(residualSumOfSquares / degreesOfFreedom);

            leverage = Vector.Create(observations.RowCount);

            // With an intercept, rowValues[0] stays 0, so in the product below only the slope
            // covariances contribute. The slots after it hold the predictor means.
            DenseVector rowValues = Vector.Create(selectedCount);
            for (int i = first; i < selectedCount; i++)
            {
                int variable = selected[i];
                if (variable < 0) rowValues[i] = 1.0;
                else rowValues[i] = means[variable];
            }

            if (selectedCount > 0)
            {
                if (!noIntercept)
                {
                    double interceptVariance = covarianceMatrix[0, 0];

                    // Computes column 0 minus the covariance matrix times rowValues. In each slope
                    // row this gives −Σ_j Cov(b_i, b_j)·x̄_j, the covariance of the intercept with
                    // slope i. That column is then mirrored into row 0, and the saved intercept
                    // variance is put back.
                    covarianceMatrix.AddProductToVector(-1, rowValues, TransposeOperation.None, 1.0, (DenseVector)covarianceMatrix.GetColumn(0));

                    covarianceMatrix.GetColumn(0).CopyTo(covarianceMatrix.GetRow(0));

                    covarianceMatrix[0, 0] = interceptVariance;
                }

                // With covariance C = L·Lᵀ, a row x gives ‖xᵀL‖² = xᵀCx; dividing by s² below
                // turns that into the leverage xᵀ(XᵀX)⁻¹x.
                TriangularMatrix cholesky = covarianceMatrix.GetCholeskyDecomposition().LowerTriangularFactor as TriangularMatrix;

                int index = 0;
                foreach (Vector observation in observations.Rows)
                {
                    for (int i = 0; i < selectedCount; i++)
                    {
                        int variable = selected[i];
                        // With an intercept, first is 1, so the marker −1 maps to column 0 (the
                        // ones) and predictor v maps to column v+1. Without one, v maps to column
                        // v.
                        rowValues[i] = observation[first + variable];
                    }

                    leverage[index++] = ((Vector)rowValues * (Matrix)cholesky).NormSquared() / (residualStandardError * residualStandardError);
                }
            }

            // A tiny positive amount is added so the distribution still gets a positive parameter
            // when degreesOfFreedom is zero.
            StudentTDistribution distribution = new StudentTDistribution(degreesOfFreedom + 2.225073858507201e-308);

            for (int i = 0; i < selectedCount; i++)
            {
                int variableIndex = selected[i];
                Variable variable = null;
                string name;
                if (variableIndex < 0)
                    name = interceptName;
                else
                {
                    variable = IndependentVariables[variableIndex];
                    name = variable.Name;
                }
                double value = coefficients[i];
                double standardError = Math.Sqrt(covarianceMatrix[i, i]);

                Parameters.Add(new Parameter(name, variable, value, standardError, distribution));
            }

            NumericalVariable dependent = DependentVariable;

            // Without an intercept the total is the uncentered sum of squares. With one, it is n
            // times the population variance, the sum of squares about the mean.
            double totalSumOfSquares = NoIntercept ? dependent.SumOfSquares : dependent.PopulationVariance * dependent.Length;

            // The regression row counts only the selected slopes, not the intercept.
            SetAnovaModelRow(0, StringResources.GetString("cRegression"), selectedCount - first, totalSumOfSquares - residualSumOfSquares);

            SetAnovaRow(AnovaRowType.Error, StringResources.GetString("cResidual"), degreesOfFreedom, residualSumOfSquares);
            SetAnovaRow(AnovaRowType.Total, StringResources.GetString("cTotal"), degreesOfFreedom + selectedCount - first, totalSumOfSquares);
            dsb();
        }
        #endregion

        #region Model properties
        /// <summary>
        /// Fixed predictors are neither entered nor removed by the step loop; the loop moves the
        /// others between Included and Excluded.
        /// </summary>
        private enum VariableStatus
        {
            Fixed = 0,
            Included = 1,
            Excluded = 2
        }

        /// <summary>
        /// Gets or sets whether to fit a model with the intercept fixed at zero.
        /// </summary>
        public bool NoIntercept
        {
            get { return noIntercept; }
            set { noIntercept = value; }
        }

        /// <summary>
        /// Gets or sets the ridge parameter.
        /// </summary>
        public double RidgeParameter
        {
            get { return ridgeParameter; }
            set
            {
                // The negated test also rejects NaN, since every comparison with NaN is false.
                if (!(value >= 0)) throw new ArgumentOutOfRangeException("value");
                ridgeParameter = value;
            }
        }

        /// <summary>
        /// Gets or sets the name of the model's intercept parameter.
        /// </summary>
        public string InterceptParameterName
        {
            get { return interceptName; }
            set { interceptName = value; }
        }
        #endregion

        #region Model computation
        /// \copydoc UnivariateModel::ComputeModel()
        protected override void ComputeModel()
        {
            // Stepwise selection works on unstandardized columns, so standardization is turned off
            // before the design is built. The flag stays off afterwards.
            if (!(object.ReferenceEquals(stepwiseOptions, null)
                || stepwiseOptions.Method == StepwiseRegressionMethod.AllVariables))
                standardize = false;

            // The data frame constructors set YF. Otherwise the design is built from the variable
            // collections, each predictor cast to NumericalVariable.
            if (YF != null)
            {
                LoadFromDataFrame();
            }
            else
            {
                BuildObservations(
                    DependentVariable,
                    ArrayHelpers.Create<NumericalVariable>(
                        IndependentVariables.Count,
                        index => IndependentVariables[index] as NumericalVariable));
            }

            // Same test as above: with no options, or with AllVariables, every predictor is fitted
            // by least squares.
            if (!(object.ReferenceEquals(stepwiseOptions, null)
                || stepwiseOptions.Method == StepwiseRegressionMethod.AllVariables))
            {
                ComputeStepwise();
            }
            else
            {
                ComputeLeastSquares();
            }
        }

        /// <summary>
        /// Drops the results that are derived on demand from an earlier fit (predicted values,
        /// sums of squares and correlations), so that they are computed again from this fit.
        /// </summary>
        private void dsb()
        {
            predictedValues = null;
            sumOfSquaresMatrix = null;
            correlationMatrix = null;
        }

        /// <summary>
        /// Reads the response, predictor matrix and weights from the data frame, checks that there
        /// are enough observations, standardizes when asked and clears cached results. It must run
        /// before either fitting path, since both read observations and responseValues.
        /// </summary>
        private void LoadFromDataFrame()
        {
            int observationCount = dataFrame.RowCount;
            int variableCount = YF.V;

            int parameterCount = variableCount;
            int columnCount = variableCount;

            // When every predictor is fitted, a constant column is kept only for an intercept
            // without standardization; the stepwise path keeps it whenever there is an intercept.
            if (stepwiseOptions == null
                || stepwiseOptions.Method == StepwiseRegressionMethod.AllVariables)
                hasConstantColumn = !noIntercept && !standardize;
            else
                hasConstantColumn = !noIntercept;

            Parameters.Clear();
            if (!noIntercept) parameterCount++;
            if (hasConstantColumn) columnCount++;

            // NoIntercept with no predictors gives zero parameters and throws; three predictors
            // plus an intercept need at least four rows.
            if (parameterCount == 0)
                throw new System.InvalidOperationException(StringResources.GetString("glmNoVariable"));
            if (observationCount < parameterCount)
                throw new InsufficientDataException(parameterCount, observationCount);


            Vector<double> responseData = null;
            Matrix<double> featureData = null;
            Vector<double> weightData = null;
            YF.ReadColumns(dataFrame, ref responseData, ref featureData, ref weightData);

            observations = featureData.AsDoubleMatrix().AsDenseMatrix();

            if (standardize)
            {
                // Each predictor column is centered on its mean and divided by its standard
                // deviation, in place.
                columnMeans = Stats.ColumnMeans(observations);
                this.columnScales = Stats.ColumnStandardDeviations(observations);

                int index = 0;
                foreach (Vector column in observations.Columns)
                {
                    double mean = columnMeans[index];
                    double scale = columnScales[index];

                    if (scale < 1.0000000149011612 * mean)
                        scale = columnScales[index] = 1;

                    column.SubtractInPlace(mean).MultiplyInPlace(1 / scale);

                    index++;
                }
            }

            responseValues = responseData.AsDoubleVector().AsDenseVector();

            if (standardize)
            {
                // With an intercept the response is centered on its mean, which is weighted when
                // weights are set.
                if (!noIntercept)
                {
                    if (weights == null)
                        responseMean = responseData.Mean();
                    else
                        responseMean = new NumericalVariable(responseValues)
                            .GetWeightedMean(weights);
                    responseValues.SubtractInPlace(responseMean);
                }
                // Taken after centering, so this is the spread of the centered response.
                responseScale = Stats.StandardDeviation(responseValues);
            }

            // Results from any earlier fit are dropped, because they refer to the old design.
            predictedValues = null;
            residuals = null;
            sumOfSquaresMatrix = null;
            correlationMatrix = null;
            covarianceMatrix = null;
            sumOfSquaresMatrix = null;
        }

        /// \copydoc UnivariateModel::GetLogLikelihood()
        public override double GetLogLikelihood()
        {
            if (!Computed) throw CreateNotComputedException();
            int observationCount = ObservationMatrix.RowCount;
            // s²·df/n is the residual sum of squares over n, the maximum likelihood error
            // variance; the Gaussian log-likelihood then depends only on n and that variance. RSS
            // 20 with n = 10 gives variance 2.
            double variance = residualStandardError * residualStandardError * degreesOfFreedom / observationCount;
            return -0.5 * observationCount * (2.8378770664093453 + Math.Log(variance));
        }

        /// <summary>
        /// Gets or sets whether to standardize the predictor columns internally before fitting.
        /// </summary>
        public bool Standardize
        {
            get { return standardize; }
            set { standardize = value; }
        }

        /// <summary>
        /// Gets or sets the dependent variable to be used for regression.
        /// </summary>
        /// <remarks>
        /// The model's dependent variable is the response variable that we want to estimate
        /// by measuring one or more independent variables.
        /// </remarks>
        public NumericalVariable DependentVariable
        {
            get
            {
                // Throws unless exactly one dependent variable is present.
                if (DependentVariables == null || DependentVariables.Count != 1)
                    ThrowHelper.ThrowInvalidOperation();
                return (NumericalVariable)DependentVariables[0];
            }
            set
            {
                // Assigning a different variable replaces the collection's content, and null
                // leaves it empty. responseVariable is kept in step for CoefficientOfVariation and
                // Summarize.
                if ((object)DependentVariables[0] != value)
                {
                    DependentVariables.Clear();
                    if (!ReferenceEquals(value, null))
                    {
                        DependentVariables.Add(value);
                    }
                    responseVariable = value;
                }
            }
        }


        /// <summary>
        /// Gets the optimal parameter values found by the regression algorithm.
        /// </summary>
        /// <returns>The optimal parameters as a vector.</returns>
        public DenseVector BestFitParameters
        {
            get
            {
                if (!Computed) throw CreateNotComputedException();
                // Parameters are copied in their stored order, intercept first when present; a new
                // vector is built on each read.
                DenseVector result = Vector.Create(Parameters.Count);
                for (int i = 0; i < Parameters.Count; i++)
                {
                    result[i] = Parameters[i].Value;
                }
                return result;
            }
        }

        /// <summary>
        /// Gets the residuals vector.
        /// </summary>
        /// <returns>The difference between actual observations and theoretical values.</returns>
        public DenseVector Residuals
        {
            get
            {
                if (!Computed) throw CreateNotComputedException();
                return residuals;
            }
        }

        /// <summary>
        /// Returns the Durbin-Watson statistic for autocorrelation.
        /// </summary>
        /// <returns>The Durbin-Watson statistic.</returns>
        public double GetDurbinWatsonStatistic()
        {
            DenseVector values = Residuals;
            double sum = 0;
            // Sum of squared differences of successive residuals over the residual sum of squares.
            // For residuals 1, −1, 1 the differences are −2 and 2, giving 8/3 ≈ 2.67; values near
            // 2 indicate no first-order autocorrelation.
            for (int i = 1; i < values.Length; i++)
            {
                double difference = values.GetValue(i) -
                    values.GetValue(i - 1);
                sum += difference * difference;
            }
            return sum / values.NormSquared();
        }

        /// <summary>
        /// Returns the Breusch-Godfrey statistic for trend or autocorrelation.
        /// </summary>
        /// <param name="order">The order of the merely predictive (non-explanatory) terms.</param>
        /// <returns>The Breusch-Godfrey test statistic.</returns>
        public SimpleHypothesisTest GetBreuschGodfreyTest(int order)
        {
            if (!Computed) throw CreateNotComputedException();
            ArgumentCheck.AtLeast(order, 1, "order");
            // The order must leave at least one observation after the lags.
            if (order >= Residuals.Length)
                throw new System.InvalidOperationException(
                    "The order must be less than the number of observations.");

            // Get array of residuals
            DenseVector actualY = Residuals;
            int variableCount = IndependentVariables.Count;

            // Create the variables for auxiliary regression
            int count = actualY.Length;
            NumericalVariable[] auxiliaryVariables = 
                new NumericalVariable[IndependentVariables.Count + order];
            Filter filter = new Filter(count, order, count);
            for (int i = 0; i < variableCount; i++)
            {
                auxiliaryVariables[i] = IndependentVariables[i]
                    .CreateSubset(filter) as NumericalVariable;
            }
            // The auxiliary response is the residual series from index order onward, so the first
            // order residuals, which lack a full set of lags, are dropped.
            NumericalVariable dependent = new NumericalVariable(
                actualY.GetSubvector(order, count - 1));
            // The column for lag k starts k−1 places into the residuals, so it runs order−k+1
            // places behind the auxiliary response. With order 2, lag 1 trails by 2 and lag 2 by
            // 1.
            for (int lag = 1; lag <= order; lag++)
            {
                auxiliaryVariables[variableCount + lag - 1] = new NumericalVariable(
                    actualY.GetSubvector(lag - 1, count - 1 - order + lag));
            }

            // Create the regression model
            LinearRegressionModel auxiliaryModel = new LinearRegressionModel(dependent, auxiliaryVariables);
            auxiliaryModel.Compute();

            // Run the test
            double statistic = (count - order) * auxiliaryModel.RSquared;
            // The LM statistic (n − order)·R² of the auxiliary regression is compared with the
            // upper tail of a chi-square distribution with order degrees of freedom.
            return new SimpleHypothesisTest(statistic,
                new ChiSquareDistribution(order), HypothesisType.OneTailedUpper);
        }

        /// <summary>
        /// Gets the predicted or fitted values.
        /// </summary>
        /// <returns>The theoretical values based on the model.</returns>
        public DenseVector PredictedValues
        {
            get
            {
                if (!Computed) throw CreateNotComputedException();
                // Computed on first read and cached until the next design build or fit clears it.
                if (predictedValues == null)
                    predictedValues = (DenseVector)(observations * BestFitParameters);
                return predictedValues;
            }
        }

        /// <summary>
        /// Returns the leverage of each observation.
        /// </summary>
        /// <returns>The leverage of each observation.</returns>
        public DenseVector GetLeverage()
        {
            if (!Computed) throw CreateNotComputedException();
            return leverage.ToDenseVector();
        }
        /// <summary>
        /// Returns the studentized residual of each observation.
        /// </summary>
        /// <returns>The studentized residual of each observation.</returns>
        public DenseVector GetStudentizedResiduals()
        {
            if (!Computed) throw CreateNotComputedException();

            double errorSumOfSquares = AnovaTable.ErrorRow.SumOfSquares;
            double errorDegreesOfFreedom = degreesOfFreedom;

            DenseVector result = Vector.Create(residuals.Length);
            for (int i = 0; i < residuals.Length; i++)
            {
                // The residual mean square SSE/df is the same for every observation; each residual
                // is divided by its own standard error √(MSE·(1−h)).
                double variance = errorSumOfSquares / errorDegreesOfFreedom;
                result[i] = residuals[i] / Math.Sqrt(variance * (1 - leverage[i]));
            }
            return result;
        }
        /// <summary>
        /// Returns the externally studentized residual of each observation.
        /// </summary>
        /// <returns>The externally studentized residual of each observation.</returns>
        public DenseVector GetExternallyStudentizedResiduals()
        {
            if (!Computed) throw CreateNotComputedException();

            double errorSumOfSquares = AnovaTable.ErrorRow.SumOfSquares;
            // One degree of freedom fewer, because each observation's squared residual is taken
            // out of the error sum below.
            double errorDegreesOfFreedom = degreesOfFreedom - 1;

            DenseVector result = Vector.Create(residuals.Length);
            for (int i = 0; i < residuals.Length; i++)
            {
                double variance = (errorSumOfSquares - residuals[i] * residuals[i]) / errorDegreesOfFreedom;
                result[i] = residuals[i] / Math.Sqrt(variance * (1 - leverage[i]));
            }
            return result;
        }

        /// <summary>
        /// Returns the predicted residual for each observation.
        /// </summary>
        /// <returns>The predicted residual for each observation.</returns>
        public DenseVector GetDeletedResiduals()
        {
            if (!Computed) throw CreateNotComputedException();

            DenseVector result = Vector.Create(residuals.Length);
            for (int i = 0; i < residuals.Length; i++)
            {
                // Predicted residual e/(1−h); e = 2 and h = 0.5 give 4. An observation with
                // leverage 1 divides by zero.
                result[i] = residuals[i] / (1 - leverage[i]);
            }
            return result;
        }

        /// <summary>
        /// Returns the studentized deleted residual of each observation.
        /// </summary>
        /// <returns>The studentized deleted residual of each observation.</returns>
        public DenseVector GetStudentizedDeletedResiduals()
        {
            if (!Computed) throw CreateNotComputedException();

            DenseVector result = Vector.Create(residuals.Length);

            double errorSumOfSquares = AnovaTable.ErrorRow.SumOfSquares;
            // The parameter count is the design column count, plus one when the intercept was
            // fitted implicitly through centering.
            int parameterCount = observations.ColumnCount;
            if (standardize && !noIntercept) parameterCount++;
            double factor = Math.Sqrt(observations.RowCount - parameterCount - 1);

            for (int i = 0; i < residuals.Length; i++)
            {
                // Computes e·√(n−p−1) / √(SSE·(1−h) − e²).
                result[i] = residuals[i] * factor /
                    Math.Sqrt(errorSumOfSquares * (1 - leverage[i]) - residuals[i] * residuals[i]);
            }

            return result;
        }

        /// <summary>
        /// Returns DFFITS for each observation.
        /// </summary>
        /// <returns>The DFFITS for each observation.</returns>
        public DenseVector GetDffits()
        {
            if (!Computed) throw CreateNotComputedException();

            DenseVector result = GetStudentizedDeletedResiduals();

            for (int i = 0; i < residuals.Length; i++)
            {
                // Each studentized deleted residual is scaled by √(h/(1−h)); for h = 0.2 the
                // factor is 0.5.
                result[i] = result[i] *
                    Math.Sqrt(leverage[i] / (1 - leverage[i]));
            }

            return result;
        }

        /// <summary>
        /// Returns Cook's Distance for each observation.
        /// </summary>
        /// <returns>Cook's Distance for each observation.</returns>
        public DenseVector GetCooksDistance()
        {
            if (!Computed) throw CreateNotComputedException();

            DenseVector result = Vector.Create(residuals.Length);
            int parameterCount = observations.ColumnCount;
            if (standardize && !noIntercept) parameterCount++;

            // Cook's distance is e²·h / (p·s²·(1−h)²), with p counted as above. For e = 1, h =
            // 0.5, p = 2 and s² = 1, this gives 0.5/(2·0.25) = 1.
            double factor = 1 / (parameterCount * residualStandardError * residualStandardError);
            for (int i = 0; i < residuals.Length; i++)
            {
                result[i] = factor * residuals[i] * residuals[i] * leverage[i] /
                    ((1 - leverage[i]) * (1 - leverage[i]));
            }

            return result;
        }

        /// <summary>
        /// Returns the variance inflation factor for each regressor.
        /// </summary>
        /// <returns>The variance inflation factor for each regressor.</returns>
        public DenseVector GetVarianceInflationFactors()
        {
            if (!Computed) throw CreateNotComputedException();

            // Filled by ComputeLeastSquares, one entry per parameter, with 1 for the intercept.
            return varianceInflationFactors;
        }

        /// <summary>
        /// Gets the coefficient of variation of the residuals.
        /// </summary>
        /// <remarks>
        /// The coefficient of variation is equal to the residual standard
        /// error divided by the mean sample.
        /// </remarks>
        public double CoefficientOfVariation
        {
            get
            {
                // Residual standard error over the response mean; a zero mean gives an infinite or
                // NaN result.
                return StandardError / responseVariable.Mean;
            }
        }

        /// <summary>
        /// Copies the response and predictor variables into responseValues and the observations
        /// matrix, adding a column of ones when needed and standardizing when asked, then clears
        /// cached results. ComputeModel calls it before either fitting path.
        /// </summary>
        internal void BuildObservations(NumericalVariable dependent,
            params NumericalVariable[] independents)
        {
            int observationCount = dependent.Length;
            int variableCount = independents.Length;

            int parameterCount = variableCount;
            int columnCount = variableCount;

            // Same rule as in LoadFromDataFrame for whether an explicit column of ones is stored.
            if (stepwiseOptions == null
                || stepwiseOptions.Method == StepwiseRegressionMethod.AllVariables)
                hasConstantColumn = !noIntercept && !standardize;
            else
                hasConstantColumn = !noIntercept;

            Parameters.Clear();
            if (!noIntercept) parameterCount++;
            if (hasConstantColumn) columnCount++;

            if (parameterCount == 0)
                throw new System.InvalidOperationException(StringResources.GetString("glmNoVariable"));
            if (observationCount < parameterCount)
                throw new InsufficientDataException(parameterCount, observationCount);

            observations = Matrix.Create(observationCount, columnCount);

            // Under ComputeModel, standardization never comes with a stored constant column, so a
            // design column index equals the predictor index in columnMeans and columnScales.
            if (standardize)
            {
                columnMeans = Vector.Create(variableCount);
                this.columnScales = Vector.Create(variableCount);
            }

            int column = 0;
            if (hasConstantColumn)
            {
                observations.GetColumn(column++).SetValue(1);
            }

            foreach (NumericalVariable variable in independents)
            {
                DenseVector columnVector = (DenseVector)observations.GetColumn(column);
                variable.CopyTo(columnVector);

                if (standardize)
                {
                    if (weights == null)
                        columnMeans[column] = variable.Mean;
                    else
                        columnMeans[column] = variable.GetWeightedMean(weights);
                    // The scale is the standard deviation unless it is tiny relative to the root
                    // mean square, as for a constant predictor. In that case it is 1, which avoids
                    // dividing by zero.
                    columnScales[column] = variable.StandardDeviation >
                        variable.RootMeanSquare * 1.4901161193847656E-08
                        ? variable.StandardDeviation : 1;
                    // Columns are centered only with an intercept. Without one they are only
                    // scaled, so the fit still passes through the origin.
                    if (!noIntercept)
                    {
                        columnVector.SubtractInPlace(columnMeans[column]);
                    }
                    columnVector.MultiplyInPlace(1 / columnScales[column]);
                }
                column++;
            }

            responseValues = Vector.Create(observationCount);
            dependent.CopyTo(responseValues);

            if (standardize)
            {
                if (!noIntercept)
                {
                    if (weights == null)
                        responseMean = dependent.Mean;
                    else
                        responseMean = dependent.GetWeightedMean(weights);
                    responseValues.SubtractInPlace(responseMean);
                }
                responseScale = dependent.StandardDeviation;
            }

            predictedValues = null;
            residuals = null;
            sumOfSquaresMatrix = null;
            correlationMatrix = null;
            covarianceMatrix = null;
            sumOfSquaresMatrix = null;
        }

        /// <summary>
        /// Gets or sets the matrix of observations.
        /// </summary>
        /// <returns>The matrix containing the observations.</returns>
        public DenseMatrix ObservationMatrix
        {
            get
            {
                if (!Computed) throw CreateNotComputedException();
                return observations;
            }
            set { observations = value; }
        }

        /// <summary>
        /// Gets or sets the vectors of weights to be applied to the observations.
        /// </summary>
        public DenseVector WeightVector
        {
            get { return weights; }
            set { weights = value; }
        }

        /// <summary>
        /// Returns an <see cref="OneSampleTest" /> object for the normality of the
        /// estimation residuals.
        /// </summary>
        ///<returns>An <see cref="OneSampleTest" /> object.</returns>
        public OneSampleTest GetNormalityOfResidualsTest()
        {
            return GetNormalityOfResidualsTest(TestOfNormality.AndersonDarling);
        }

        /// <summary>
        /// Returns an <see cref="OneSampleTest" /> object for the normality of the
        /// estimation residuals, using the specified test method.
        /// </summary>
        /// <param name="test">A value from the <see cref="TestOfNormality" />
        /// enumeration that specifies which test method to use.</param>
        ///<returns>An <see cref="OneSampleTest" /> object.</returns>
        public OneSampleTest GetNormalityOfResidualsTest(TestOfNormality test)
        {
            if (!Computed) throw CreateNotComputedException();
            NumericalVariable residualVariable = new NumericalVariable(residuals);

            switch (test)
            {
                // Each test checks the residuals against a normal distribution with mean 0 and
                // standard deviation equal to the residual standard error. Shapiro–Wilk needs 3 to
                // 5000 residuals and throws otherwise, and an unknown test value throws
                // ArgumentOutOfRangeException.
                case TestOfNormality.AndersonDarling:
                    return new AndersonDarlingTest(residualVariable, 0, residualStandardError);

                case TestOfNormality.ChiSquared:
                    return new ChiSquareGoodnessOfFitTest(residualVariable,
                        new NormalDistribution(0, residualStandardError), 1);

                case TestOfNormality.ShapiroWilk:
                    if (residualVariable.Length < 3 || residualVariable.Length > 5000)
                        throw new InvalidOperationException();
                    return new ShapiroWilkTest(residualVariable);

                default:
                    throw new ArgumentOutOfRangeException("test");
            }
        }
        /// <summary>
        /// Predicts a dependent variable value based on the specified values for the 
        /// independent variables.
        /// </summary>
        /// <param name="independentValues">The values of all independent variables.</param>
        /// <returns>The predicted value of the dependent variable.</returns>
        public double Predict(double[] independentValues)
        {
            if (ReferenceEquals(independentValues, null))
                throw new ArgumentNullException("independentValues");
            // The array is converted to a dense vector and handled by the vector overload.
            return Predict((Vector)(DenseVector)independentValues);
        }
        /// <summary>
        /// Predicts a dependent variable value based on the specified values for the 
        /// independent variables.
        /// </summary>
        /// <param name="independentValues">The values of all independent variables as vector.</param>
        /// <returns>The predicted value of the dependent variable.</returns>
        public double Predict(Vector independentValues)
        {
            if (ReferenceEquals(independentValues, null))
                throw new ArgumentNullException("independentValues");
            if (!Computed) throw CreateNotComputedException();
            // independentValues holds the predictors only, without a leading 1. For parameters (2,
            // 3) and x = (4), the result is 2 + 4·3 = 14.
            double result = 0;
            int first = noIntercept ? 0 : 1;
            if (!noIntercept) result = Parameters[0].Value;
            for (int i = first; i < Parameters.Count; i++)
            {
                result += independentValues[i - first] * Parameters[i].Value;
            }
            return result;
        }

        /// <summary>
        /// Predicts the dependent variable values based on the specified vectors for the 
        /// independent variables.
        /// </summary>
        /// <param name="independentValues">A matrix of values of all independent variables.</param>
        /// <returns>Thr predicted values of the dependent variable collected in a vector.</returns>
        public DenseVector Predict(Matrix independentValues)
        {
            if (ReferenceEquals(independentValues, null))
                throw new ArgumentNullException("independentValues");
            if (!Computed) throw CreateNotComputedException();

            // With an intercept, every entry starts at the intercept, and the slopes times each
            // matrix row are added on.
            DenseVector parameters = BestFitParameters;
            DenseVector result = Vector.Create(independentValues.RowCount);

            if (!noIntercept)
            {
                result.SetValue(Parameters[0].Value);
                parameters = (DenseVector)parameters.GetSubvector(1, parameters.Length - 1);
            }

            independentValues.AddProductToVector(1, parameters,
                TransposeOperation.None, 1, result);

            return result;
        }

        /// <summary>
        /// Returns the width of a confidence interval for predicted values.
        /// </summary>
        /// <param name="x">The vector of independent variable values for the
        /// prediction point.</param>
        /// <param name="confidenceLevel">The confidence level.</param>
        /// <returns>The distance from the center of the confidence interval to its border.</returns>
        public double GetPredictionBandwidth(Vector x, double confidenceLevel)
        {
            // With an intercept, the point becomes one entry longer, with a leading 1 followed by
            // its values. This matches the intercept-first order of the covariance matrix.
            if (!noIntercept)
            {
                DenseVector values = x.AsDenseVector();
                x = new UnitBandVector(x.Length + 1, 0, x.Length, UnitPosition.Start, values.StorageArray, values.Storage.Offset, values.StorageIncrement, true);
            }

            // Prediction standard error √(s² + xᵀCx): the error of a new observation plus the
            // uncertainty of the fitted mean at x.
            double standardError = Math.Sqrt(
                residualStandardError * residualStandardError +
                x.DotProduct((Matrix)GetCovarianceMatrix() * x));

            // Two-sided critical value from the Student t quantile at (1+level)/2, for example
            // 0.975 for a 0.95 level.
            double criticalValue = new StudentTDistribution(degreesOfFreedom)
                .InverseDistributionFunction(0.5 * (1.0 + confidenceLevel));

            return standardError * criticalValue;
        }

        /// <summary>
        /// Returns the width of a 95% confidence interval for predicted values.
        /// </summary>
        /// <param name="x">The vector of independent variable values for the
        /// prediction point.</param>
        /// <returns>The distance from the center of the confidence interval to its border.</returns>
        public double GetPredictionBandwidth(Vector x)
        {
            return GetPredictionBandwidth(x, 0.95);
        }

        /// <summary>
        /// Returns the width of a confidence interval for the fitted response variable.
        /// </summary>
        /// <param name="x">The vector of independent variable values for the
        /// response.</param>
        /// <param name="confidenceLevel">The confidence level.</param>
        /// <returns>The distance from the center of the confidence interval to its border.</returns>
        public double GetConfidenceBandwidth(Vector x, double confidenceLevel)
        {
            if (!noIntercept)
            {
                DenseVector values = x.AsDenseVector();
                x = new UnitBandVector(x.Length + 1, 0, x.Length, UnitPosition.Start, values.StorageArray, values.Storage.Offset, values.StorageIncrement, true);
            }
            // Without the s² term, this is only the uncertainty of the fitted mean at x.
            double standardError = Math.Sqrt(
                x.DotProduct((Matrix)GetCovarianceMatrix() * x));

            double criticalValue = new StudentTDistribution(degreesOfFreedom)
                .InverseDistributionFunction(0.5 * (1.0 + confidenceLevel));

            return standardError * criticalValue;
        }

        /// <summary>
        /// Returns the width of a 95% confidence interval for the fitted response variable.
        /// </summary>
        /// <param name="x">The vector of independent variable values for the
        /// response.</param>
        /// <returns>The distance from the center of the confidence interval to its border.</returns>
        public double GetConfidenceBandwidth(Vector x)
        {
            return GetConfidenceBandwidth(x, 0.95);
        }

        /// <summary>
        /// Returns matrix of the sums of squares and cross products.
        /// </summary>
        /// <returns>The matrix of the sums of squares and cross products.</returns>
        public SymmetricMatrix GetSumOfSquaresMatrix()
        {
            if (!Computed) throw CreateNotComputedException();

            // Computed once and cached until a new design or fit clears it.
            if (sumOfSquaresMatrix != null)
                return sumOfSquaresMatrix;

            // The running means restart from zero and are overwritten by this pass.
            if (columnMeans == null)
                columnMeans = Vector.Create(Parameters.Count);
            columnMeans.SetToZero();

            sumOfSquaresMatrix = Matrix.CreateSymmetric(observations.ColumnCount);

            if (weights == null)
            {
                totalWeight = observations.RowCount;

                int count = 0;
                foreach (Vector row in observations.Rows)
                {
                    count++;
                    // Unweighted update: with fraction 1/count, (1 − 1/count)·d_j·d_k adds the new
                    // row's share of the centered cross products. Here d is measured from the old
                    // means, and a column's mean moves only after its products have been added.
                    double fraction = 1.0 / count;
                    for (int j = 0; j < observations.ColumnCount; j++)
                    {
                        for (int k = j; k < observations.ColumnCount; k++)
                        {
                            sumOfSquaresMatrix[k, j] += (row[k] - columnMeans[k]) *
                                (row[j] - columnMeans[j]) * (1.0 - fraction);
                        }

                        columnMeans[j] += (row[j] - columnMeans[j]) * fraction;
                    }
                }
            }
            else
            {
                int index = 0;
                double weightSum = 0.0;
                foreach (Vector row in observations.Rows)
                {
                    double previousWeightSum = weightSum;
                    weightSum += weights[index];
                    // Weighted form of the same update: w/W · W_prev; with unit weights it reduces
                    // to the branch above.
                    double fraction = weights[index] / weightSum;

                    for (int j = 0; j < observations.ColumnCount; j++)
                    {
                        for (int k = j; k < observations.ColumnCount; k++)
                        {
                            sumOfSquaresMatrix[k, j] += fraction *
                                (row[k] - columnMeans[k]) * (row[j] - columnMeans[j]) * previousWeightSum;
                        }
                        columnMeans[j] += fraction * (row[j] - columnMeans[j]);
                    }

                    index++;
                }
                totalWeight = weightSum;
            }

            // When the columns are stored standardized, the matrix is scaled by columnScales on
            // both sides to return to original units.
            if (standardize)
                sumOfSquaresMatrix.ScaleRowsAndColumns(columnScales);

            return sumOfSquaresMatrix;
        }
        /// <summary>
        /// Fits all predictors at once by weighted or ridge least squares, through a QR
        /// decomposition or, when the design is rank deficient, an SVD of the design built by
        /// ComputeModel. It converts standardized results back to original units, computes
        /// residuals, leverage, parameter covariance and variance inflation factors, and fills
        /// Parameters and the ANOVA rows. Weights are applied by scaling the rows of observations
        /// in place, and the rows are scaled back before residuals are formed.
        /// </summary>
        internal void ComputeLeastSquares()
        {
            DenseVector response;
            DenseVector scaleFactors = null;

            if (weights == null)
            {
                response = responseValues.ToDenseVector();
                totalWeight = observations.RowCount;
            }
            else
            {
                scaleFactors = weights.ToDenseVector();
                totalWeight = scaleFactors.Sum();

                double maxWeight = scaleFactors.Max();
                for (int i = 0; i < scaleFactors.Length; i++)
                {
                    // Non-positive weights become a tiny fraction of the largest weight. The
                    // square root below is then defined, and the row stays in the fit with almost
                    // no influence.
                    if (scaleFactors[i] <= 0)
                        scaleFactors[i] = maxWeight * Elementary.Pow(2.2204460492503131E-16, 2);
                }
                // Multiplying rows and response by √w turns weighted least squares into an
                // ordinary one, since Σ w·e² equals the squared norm of the scaled residuals.
                scaleFactors.MapInPlace(x => Math.Sqrt(x));

                response = (DenseVector)Vector.ElementwiseMultiply(responseValues, scaleFactors);
                observations.ScaleRows(scaleFactors);
            }

            int observationCount = observations.RowCount;
            // Ridge appends one row per non-constant column, holding √(n·λ) on its diagonal, and
            // pads the response with zeros. Least squares on this augmented system adds n·λ·‖b‖²
            // to the residual sum of squares. With 10 rows, a constant column and two predictors,
            // the matrix grows to 12 rows, and rows 10 and 11 get √(10λ) in columns 1 and 2.
            if (ridgeParameter > 0)
            {
                int firstColumn = hasConstantColumn ? 1 : 0;

                DenseMatrix augmented = Matrix.Create(observationCount +
                    observations.ColumnCount - firstColumn, observations.ColumnCount);
                observations.CopyTo(augmented);
                // The diagonal at offset −(n − firstColumn), started at firstColumn, reaches
                // exactly the appended rows. It skips the constant column, so the intercept is not
                // penalized.
                ArraySlice<double> diagonal = augmented.Storage.Diagonal(
                    -observationCount + firstColumn).From(firstColumn);

                ArrayFunctions.Add(augmented.ColumnCount - firstColumn,
                    diagonal, Math.Sqrt(observations.RowCount * ridgeParameter), diagonal);

                observations = augmented;

                DenseVector augmentedResponse = Vector.Create(augmented.RowCount);
                response.CopyTo(augmentedResponse);
                response = augmentedResponse;
            }

            // With standardization and an intercept, the intercept has no column and is recovered
            // afterwards, so it is counted separately here.
            int parameterCount = observations.ColumnCount;
            if (standardize && !noIntercept) parameterCount++;

            degreesOfFreedom = observations.RowCount - parameterCount;

            DenseVector parameters = Vector.Create(parameterCount);
            DenseVector coefficients = parameters;

            covarianceMatrix = Matrix.CreateSymmetric(parameterCount);
            SymmetricMatrix covariance = covarianceMatrix;

            // In that case the slopes go after the intercept slot. Their covariance block is a
            // symmetric matrix built over the same value storage starting at (1,1), so the work
            // below fills the trailing block of covarianceMatrix.
            if (standardize && !noIntercept)
            {
                coefficients = (DenseVector)coefficients.GetSubvector(1, coefficients.Length - 1);

                covariance = new SymmetricMatrix(observations.ColumnCount,
                    covariance.Storage.Values, covariance.TriangleMode,
                    covariance.Storage.From(1, 1).Offset,
                    covariance.Storage.LeadingDimension, true);
            }

            Matrix factor;
            // With no columns (an intercept-only standardized model) nothing is solved, and each
            // leverage reduces to the 1/n offset below.
            if (observations.ColumnCount == 0)
            {
                factor = covariance;
            }
            else
            {
                QRDecomposition qr = observations.GetQRDecomposition();

                // A rank below the column count, judged with tolerance 1e-14, switches to the SVD
                // branch.
                bool rankDeficient = qr.Rank(1e-14) < qr.ColumnCount;

                if (!rankDeficient)
                {
                    // Full rank: the orthogonal factor is applied to the response, and its leading
                    // entries are back-substituted against R to give the least squares
                    // coefficients.
                    qr.OrthogonalFactor.Solve(response, true);
                    response.GetSubvector(0, observations.ColumnCount - 1).CopyTo(coefficients);

                    qr.UpperTriangularFactor.Solve(coefficients, true);

                    // Since XᵀX = RᵀR, the unscaled covariance (XᵀX)⁻¹ equals R⁻¹R⁻ᵀ. It is
                    // accumulated from R⁻¹ as an outer product, and R⁻¹ is kept as the leverage
                    // factor.
                    TriangularMatrix inverseFactor = (TriangularMatrix)qr
                        .TrimmedUpperTriangularFactor;
                    inverseFactor = (TriangularMatrix)inverseFactor.GetInverse();

                    factor = inverseFactor;

                    covariance.AddOuterProduct(inverseFactor);
                }
                else
                {
                    SingularValueDecomposition svd = 
                        observations.GetSingularValueDecomposition(
                            SingularValueDecompositionFactors.All, false);

                    Matrix left = svd.LeftSingularVectors;
                    Matrix right = svd.RightSingularVectors;
                    Vector singularValues = svd.SingularValues;

                    // Rank deficient: the coefficients are Σ (uᵢ·y/σᵢ)·vᵢ, summed over the leading
                    // singular values up to the rank.
                    for (int i = 0; i < svd.Rank(); i++)
                    {
                        coefficients.AddScaledInPlace(left.GetColumn(i).DotProduct(response) /
                            singularValues.GetValue(i), right.GetColumn(i));
                    }

                    // V with its columns divided by the singular values is V·Σ⁻¹; its outer
                    // product V·Σ⁻²·Vᵀ stands in for (XᵀX)⁻¹.
                    DenseMatrix scaledRight = right.ToDenseMatrix();
                    scaledRight.UnscaleColumns(singularValues);

                    factor = scaledRight;
                    covariance.AddOuterProduct(scaledRight);
                }
            }


            if (ridgeParameter > 0)
            {
                // The ridge rows are dropped again, so leverage and residuals use only real
                // observations.
                observations = observations.GetSubmatrix(0, observationCount - 1, 0, observations.ColumnCount - 1).AsDenseMatrix();
            }
            leverage = Vector.Create(observations.RowCount);

            DenseVector projection = Vector.Create(observations.ColumnCount);

            int row = 0;

            double leverageOffset = 0;
            // Centering removes the intercept column, whose contribution to every leverage is 1/n.
            if (standardize && !noIntercept) leverageOffset = 1.0 / observations.RowCount;

            foreach (Vector observation in observations.Rows)
            {
                // projection = factorᵀ·x, so its squared norm is xᵀ(XᵀX)⁻¹x for the scaled row.
                factor.AddProductToVector(1.0, observation, TransposeOperation.Transpose, 0.0, projection);
                leverage[row++] = leverageOffset + projection.NormSquared();
            }
            // Rows go back to their original scale before residuals and predictions are formed.
            if (scaleFactors != null) observations.UnscaleRows(scaleFactors);

            // Residuals are taken on the response as stored, which is centered when standardizing
            // with an intercept; only the predictions get the mean added back.
            residuals = responseValues.ToDenseVector();
            predictedValues = (DenseVector)(observations * coefficients);

            residuals.SubtractInPlace(predictedValues);

            if (standardize)
            {
                if (!noIntercept)
                {
                    predictedValues.AddInPlace(responseMean);
                }
            }

            // With weights, the residual sum of squares is Σ w·e².
            double residualSumOfSquares = scaleFactors == null
                ? residuals.NormSquared()
                : weights.DotProduct(Vector.Pow(residuals, 2));

            residualStandardError = Math.Sqrt(residualSumOfSquares / degreesOfFreedom);

            DenseVector interceptCovariances = null;
            if (standardize)
            {
                // Back to original units: each covariance entry is divided by both column scales,
                // and each slope by its column's scale. A standardized slope of 3 on a column with
                // scale 2 becomes 1.5.
                covariance.UnscaleRowsAndColumns(columnScales);
                coefficients.ElementwiseDivideInPlace(columnScales);

                // The intercept is b0 = ȳ − Σ bⱼx̄ⱼ. Its covariance with slope j is −Σₖ C_jk·x̄ₖ,
                // and its variance is x̄ᵀCx̄ + 1/W, all before multiplying by s². With ȳ = 10, a
                // single slope of 1.5 and x̄ = 4, the intercept is 4.
                if (!noIntercept && covarianceMatrix.RowCount > 1)
                {
                    interceptCovariances = (DenseVector)covarianceMatrix.GetRow(0, 1, covarianceMatrix.RowCount - 1);
                    covariance.AddProductToVector(
                        -1, columnMeans, TransposeOperation.None, 0, interceptCovariances);
                    covarianceMatrix[0, 0] = columnMeans.DotProduct((Matrix)covariance
                        * (Vector)columnMeans) + 1.0 / totalWeight;

                    parameters[0] = responseMean - coefficients.DotProduct(columnMeans);
                }
            }

            // Everything so far was (XᵀX)⁻¹ or derived from it; multiplying by s² turns it into
            // the parameter covariance.
            covarianceMatrix.Multiply(residualStandardError * residualStandardError);
            StudentTDistribution distribution = new StudentTDistribution(degreesOfFreedom +
                2.225073858507201e-308);
            varianceInflationFactors = Vector.Create(parameterCount);
            // VIF_j = (n−1)·Var(x_j)·Var(b_j)/s², and the intercept gets 1.
            double inflationScale = (observations.RowCount - 1) / (residualSumOfSquares / degreesOfFreedom);

            for (int index = 0; index < parameterCount; index++)
            {
                Variable variable = null;
                // Each parameter index maps to a predictor index, shifted by one when the
                // intercept comes first.
                if (noIntercept) variable = IndependentVariables[index];
                else if (index > 0)
                    variable = IndependentVariables[index - 1];
                string name;
                if (index == 0 && !noIntercept)
                    name = interceptName;
                else
                    name = variable.Name;
                double value = parameters[index];

                if (variable == null) varianceInflationFactors[index] = 1;
                else varianceInflationFactors[index] = inflationScale * covarianceMatrix[index, index] * ((NumericalVariable)variable).Variance;

                double standardError = Math.Sqrt(covarianceMatrix[index, index]);

                Parameters.Add(new Parameter(name, variable, value, standardError, distribution));
            }

            NumericalVariable dependent = (NumericalVariable)DependentVariables[0];

            double totalSumOfSquares;
            // Without an intercept the total sum of squares is uncentered; with one it is centered
            // about the mean, weighted when weights are set. Unweighted with an intercept, this is
            // n times the population variance.
            if (scaleFactors == null)
            {
                totalSumOfSquares = NoIntercept ? responseValues.NormSquared() :
                    Stats.PopulationVariance(responseValues) * dependent.Length;
            }
            else if (NoIntercept)
                totalSumOfSquares = weights.DotProduct(Vector.Pow(responseValues, 2));
            else
            {
                double weightedMean = weights.DotProduct(responseValues) / Stats.Sum(weights);
                totalSumOfSquares = weights.DotProduct(Vector.Pow(
                    responseValues -
                    weightedMean, 2));
            }

            // The regression row has one degree of freedom per predictor; the error and total rows
            // follow from degreesOfFreedom.
            SetAnovaModelRow(0, StringResources.GetString("cRegression"),
                IndependentVariables.Count, totalSumOfSquares - residualSumOfSquares);

            SetAnovaRow(AnovaRowType.Error, StringResources.GetString("cResidual"),
                degreesOfFreedom, residualSumOfSquares);
            SetAnovaRow(AnovaRowType.Total, StringResources.GetString("cTotal"),
                degreesOfFreedom + IndependentVariables.Count, totalSumOfSquares);
        }
        /// <summary>
        /// Returns the variance-covariance matrix.
        /// </summary>
        /// <returns>The variance-covariance matrix.</returns>
        public SymmetricMatrix GetCovarianceMatrix()
        {
            // After a fit this holds the parameter covariance. Only when it has been cleared does
            // it fall back to the sum-of-squares matrix divided by totalWeight − 1.
            if (covarianceMatrix == null)
            {
                covarianceMatrix = (SymmetricMatrix)GetSumOfSquaresMatrix().Clone();
                covarianceMatrix.Multiply(1 / (totalWeight - 1));
            }
            return covarianceMatrix;
        }

        /// <summary>
        /// Returns the matrix of correlation coefficients.
        /// </summary>
        /// <returns>The matrix of correlation coefficients.</returns>
        public SymmetricMatrix GetCorrelationMatrix()
        {
            if (correlationMatrix == null)
            {
                // Each entry of the cloned matrix is divided by the square roots of both matching
                // diagonal entries, working through its upper triangle.
                correlationMatrix = (SymmetricMatrix)GetSumOfSquaresMatrix().Clone();
                Vector scales = Vector.Sqrt(correlationMatrix.GetDiagonal());

                TriangularMatrix upper = TriangularMatrix.ExtractUpperTriangle(correlationMatrix);
                upper.UnscaleColumns(scales).UnscaleRows(scales);
            }

            return correlationMatrix;
        }
        #endregion

        #region Model summary

        /// \copydoc StatisticalModel::Summarize(SummaryOptions)
        public override string Summarize(SummaryOptions options)
        {
            StringBuilder result = new StringBuilder();
            result.AppendFormat("# observations: {0}", responseVariable.Length);

            // The fit statistics and ANOVA table are written only after the model is computed;
            // before that, only the observation count appears.
            if (Computed)
            {
                result.AppendFormat("R Squared:      {0,12:F4}        Log-likelihood: {1,12:F2}", RSquared, GetLogLikelihood());
                result.AppendFormat("Adj. R Squared: {0,12:F4}        AIC:            {1,12:F2}", AdjustedRSquared, GetAkaikeInformationCriterion());
                result.AppendFormat("Standard error: {0,12:F4}        BIC:            {1,12:F2}", StandardError, GetBayesianInformationCriterion());
                result.Append(AnovaTable.ToString());
                result.Append(new string('=', 78));

                foreach (double value in summaryValues)
                {
                    result.Append(value);
                }

                result.Append(new string('=', 78));
            }

            return result.ToString();
        }
        #endregion
    }
}
