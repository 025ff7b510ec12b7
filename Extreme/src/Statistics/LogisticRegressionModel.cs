using System;
using System.ComponentModel;
using System.Globalization;
using System.Text;
using Extreme.Mathematics;
using Extreme.Mathematics.EquationSolvers;
using Extreme.Mathematics.LinearAlgebra;
using Extreme.Statistics.Distributions;
using Extreme.Statistics.Tests;

namespace Extreme.Statistics {
    /// <summary>
    /// Represents binary logistic and multinomial logit regression models.
    /// </summary>
    /// <remarks><para>If your dependent variable has only two levels, use binary logistic regression
    /// (<see cref="LogisticRegressionMethod.Binary"/>).</para>
    /// <para>If your dependent variable has more than two levels, use nominal multinomial logistic
    /// regression (<see cref="LogisticRegressionMethod.Nominal"/>). Ordinal logistic regression,
    /// for ordinal dependent variables, is not supported.</para></remarks>
    public class LogisticRegressionModel : UnivariateModel {
        /// <summary>
        /// Weights per observation, indexed like the rows of the observation matrix; null means
        /// every observation counts once.
        /// </summary>
        private DenseVector cases;
        private DenseMatrix observations;
        private DenseVector values;
        private DenseVector parameters;
        private DenseVector residuals;
        private SymmetricMatrix covarianceMatrix;
        private SymmetricMatrix informationMatrix;
        private int df;
        private LogisticRegressionMethod method;
        private object method_state;
        private int numberOfClasses;
        private NumericalVariable[] indicatorVariables;
        private DenseVector linkValues;
        private DenseMatrix linkValueMatrix;
        private DenseMatrix indicatorMatrix;
        private DenseMatrix indicatorMatrix2;
        /// <summary>
        /// The log-likelihood is never positive, so a positive value marks it as not yet computed;
        /// GetLogLikelihood fills it in on first use and then returns the stored value.
        /// </summary>
        private double logLikelihood = 1.0;
        /// <summary>
        /// Same positive "not yet computed" marker as the field above, used by
        /// GetBaseLogLikelihood.
        /// </summary>
        private double baseLogLikelihood = 1.0;
        private AlgorithmStatus estimationStatus;

        private string interceptParameterName = "Constant";

        /// <summary>
        /// Initializes a new instance of the <see cref="LogisticRegressionModel"/> class.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <param name="dependentVariable">The dependent variable.</param>
        /// <param name="independentVariables">The independent variables.</param>
        public LogisticRegressionModel(VariableCollection data,
            string dependentVariable, string[] independentVariables)
            : base(data, dependentVariable, independentVariables, 3) { }

        /// <summary>
        /// Initializes a new instance of the <see cref="LogisticRegressionModel"/> class.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <param name="dependentVariable">The dependent variable.</param>
        /// <param name="independentVariables">The independent variables.</param>
        public LogisticRegressionModel(System.Data.DataTable data,
            string dependentVariable, string[] independentVariables)
            : this(new VariableCollection(data, CultureInfo.CurrentCulture), dependentVariable, independentVariables) { }

        /// <summary>
        /// Initializes a new instance of the <see cref="LogisticRegressionModel"/> class.
        /// </summary>
        /// <param name="dependentData">The dependent data.</param>
        /// <param name="independentData">The independent data.</param>
        public LogisticRegressionModel(Vector dependentData, Matrix independentData)
            : base(new NumericalVariable("Y", dependentData), new NumericalVariable[0], 3) {
            // The base constructor has already wrapped dependentData by the time these checks run.
            if (dependentData == null) throw new ArgumentNullException("dependentData");
            if (independentData == null) throw new ArgumentNullException("independentData");
            if (dependentData.Length != independentData.RowCount) throw new DimensionMismatchException();

            // Independent columns are named X1, X2, ... in column order, so the name of parameter
            // i is "X" followed by i, with the intercept at index 0.
            int i = 1;
            foreach (Vector column in independentData.Columns) {
                IndependentVariables.Add(new NumericalVariable(
                    String.Format(CultureInfo.CurrentCulture, "X{0}", i), column));
                i++;
            }
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="LogisticRegressionModel"/> class.
        /// </summary>
        /// <param name="dependentVariable">The dependent variable.</param>
        /// <param name="independentVariables">The independent variables.</param>
        public LogisticRegressionModel(NumericalVariable dependentVariable,
            params NumericalVariable[] independentVariables)
            : base(dependentVariable, independentVariables, 3) { }

        /// <summary>
        /// Initializes a new instance of the <see cref="LogisticRegressionModel"/> class.
        /// </summary>
        /// <param name="dependentVariable">The dependent variable.</param>
        /// <param name="independentVariables">The independent variables.</param>
        /// <param name="method">The method.</param>
        public LogisticRegressionModel(CategoricalVariable dependentVariable,
            NumericalVariable[] independentVariables, LogisticRegressionMethod method)
            : base(dependentVariable, independentVariables, 3) {
            // For binary logistic regression, Scale[1] becomes the outcome coded 1 and Scale[0]
            // the outcome coded 0.
            if (method == LogisticRegressionMethod.Binary) {
                if (dependentVariable.Scale.Count != 2)
                    throw new ArgumentException("The dependent variable in a binary logistic regression " +
                        "must have exactly two levels.");
            } else {
                // For nominal regression the last level is the reference category and gets no
                // equation of its own, so k levels give k - 1 equations.
                if (dependentVariable.Scale.Count < 2)
                    throw new ArgumentException("The dependent variable in a logistic regression " +
                        "must have at least two levels.");
            }
            this.method = method;
        }

        /// <summary>
        /// A single shared delegate that every vector apply call reuses.
        /// </summary>
        private static Func<double, double> logisticFunction = new Func<double, double>(Logistic);

        private static double Logistic(double x) {
            return 1.0 / (1.0 + Math.Exp(-x));
        }

        /// <summary>
        /// Gets or sets the value for the logistic regression.
        /// </summary>
        public LogisticRegressionMethod Method {
            get { return method; }
            set { method = value; }
        }

        /// <summary>
        /// Gets or sets the name of the intercept parameter.
        /// </summary>
        /// <value>The name of the intercept parameter.</value>
        /// <remarks><para>Since the intercept does not conceptually belong to any of the
        /// independent variables, the intercept parameter is named separately, and in fact
        /// can be named arbitrarily via this property.</para></remarks>
        public string InterceptParameterName {
            get {
                return interceptParameterName;
            }
            set {
                interceptParameterName = value;
            }
        }

        /// <summary>
        /// Computes the model maximizing the likelihood function, using the Dogleg algorithm.
        /// </summary>
        protected override void ComputeModel() {
            // PrepareData must run first. It builds the observation matrix and the dependent
            // vector that both solvers read.
            PrepareData();
            this.logLikelihood = 1.0;
            this.baseLogLikelihood = 1.0;
            switch (method) {
                case LogisticRegressionMethod.Binary:
                    ComputeBinaryModel();
                    break;
                case LogisticRegressionMethod.Nominal:
                    ComputeNominalModel();
                    break;
                default:
                    throw new InvalidOperationException(
                        "Only binary and nominal logistic regression are supported.");
            }
        }

        /// <summary>
        /// Gets the estimated parameters of the logistic model.
        /// </summary>
        /// <remarks>This is simply a convenient vector of the parameter values only, without
        /// the other parameters attributes such as standard errors.</remarks>
        public DenseVector BestFitParameters {
            get {
                if (!Computed) throw CreateNotComputedException();
                // Returns a new vector on each call, so changing it does not change the fitted
                // parameters.
                DenseVector result = Vector.Create(Parameters.Count);
                for (int i = 0; i < Parameters.Count; i++) {
                    result[i] = Parameters[i].Value;
                }
                return result;
            }
        }


        /// <summary>
        /// Gets the regression residuals.
        /// </summary>
        public DenseVector Residuals {
            get {
                if (!Computed) throw CreateNotComputedException();
                return residuals;
            }
        }

        /// <summary>
        /// Gets the predicted dependent values.
        /// </summary>
        /// <value>The predicted values.</value>
        public DenseVector PredictedValues {
            get {
                if (!Computed) throw CreateNotComputedException();
                // Gives the probability of the outcome coded 1 for each observation in the
                // training data.
                return (DenseVector)Vector.Apply(logisticFunction, observations * this.BestFitParameters);
            }
        }

        #region Model statistics
        /// <summary>
        /// Gets the <see cref="CoefficientOfVariation"/> of the dependent variable
        /// <see cref="NumericalVariable"/>.
        /// </summary>
        /// <value>The coefficient of variation.</value>
        public double CoefficientOfVariation {
            get {
                return ((NumericalVariable)DependentVariables[0]).CoefficientOfVariation;
            }
        }
        #endregion Model statistics

        private void PrepareData() {
            // Column 0 of the observation matrix is a column of ones for the intercept.
            // Independent variable j goes in column j + 1.
            int param_count = IndependentVariables.Count + 1;      // One more for the intercept.

            // Clear the parameter collection in case this model is computed multiple times.
            Parameters.Clear();

            // There must be at least as many observations as coefficients. For example, 2
            // independent variables need at least 3 observations.
            if (IndependentVariables.Observations.Count < param_count) {
                throw new InsufficientDataException(param_count, IndependentVariables.Observations.Count);
            }

            observations = Matrix.Create(IndependentVariables.Observations.Count, param_count);

            int i = 0;
            observations.GetColumn(i++).SetValue(1.0);

            while (i <= IndependentVariables.Count) {
                NumericalVariable current_variable = (NumericalVariable)IndependentVariables[i - 1];
                current_variable.CopyTo(observations.GetColumn(i));
                i++;
            }

            // Ready the dependent data in a vector.
            switch (method) {
                case LogisticRegressionMethod.Binary:
                    this.values = Vector.Create(IndependentVariables.Observations.Count);
                    Variable dependent_variable = DependentVariables[0];
                    if (dependent_variable is NumericalVariable) {
                        ((NumericalVariable)dependent_variable).CopyTo(this.values);
                    } else {
                        CategoricalVariable categorical_dependent_variable = (CategoricalVariable)dependent_variable;
                        NumericalVariable indicator_variable =
                            categorical_dependent_variable.CreateIndicatorVariable(categorical_dependent_variable.Scale[1]);
                        indicator_variable.CopyTo(this.values);
                    }
                    break;
                case LogisticRegressionMethod.Nominal:
                    CategoricalVariable categorical_data = (CategoricalVariable)this.DependentVariables[0];
                    int casesCount = IndependentVariables.Observations.Count;
                    int equationsCount = categorical_data.Scale.Count - 1;

                    indicatorVariables = new NumericalVariable[equationsCount];
                    // The layout matches the column-major probability matrix. The entry for
                    // equation e and case c is at e * casesCount + c. For example, with 10 cases,
                    // equation 1 and case 3 is at index 13.
                    values = Vector.Create(casesCount * equationsCount);
                    // No indicator is built for the last level, which is the reference category.
                    for (int i_indicator = 0; i_indicator < categorical_data.Scale.Count - 1; i_indicator++) {
                        indicatorVariables[i_indicator] =
                            categorical_data.CreateIndicatorVariable(categorical_data.Scale[i_indicator]);
                        indicatorVariables[i_indicator].CopyTo(values.StorageArray, i_indicator * casesCount);
                    }
                    break;
            }
        }

        /// <summary>
        /// Gets or sets the matrix of independent variable values.
        /// </summary>
        /// <value>The independent data matrix.</value>
        [System.ComponentModel.EditorBrowsable(EditorBrowsableState.Advanced)]
        public DenseMatrix ObservationMatrix {
            get {
                if (!Computed) throw CreateNotComputedException();
                return observations;
            }
            set {
                observations = value;
            }
        }

        /// <summary>
        /// Gets or sets the weights.
        /// </summary>
        /// <value>The weights.</value>
        /// <remarks>Must have the same length as the dependent variable, if set.</remarks>
        [System.ComponentModel.EditorBrowsable(EditorBrowsableState.Advanced)]
        public DenseVector WeightVector {
            get {
                return cases;
            }
            set {
                cases = value;
            }
        }

        #region Predictions

        /// <summary>
        /// Computes a prediction from a model.
        /// </summary>
        /// <param name="independentValues">The independent values.</param>
        /// <returns>The value of the dependent variable.</returns>
        public double Predict(double[] independentValues) {
            if (independentValues == null) throw new ArgumentNullException("independentValues");
            // The array must leave out the intercept. Its element i - 1 is paired with parameter
            // i.
            return Predict((Vector)(DenseVector)independentValues);
        }

        /// <summary>
        /// Computes a prediction from a model.
        /// </summary>
        /// <param name="independentValues">The independent values.</param>
        /// <returns>The value of the dependent variable.</returns>
        public double Predict(Vector independentValues) {
            if (independentValues == null) throw new ArgumentNullException("independentValues");
            if (!Computed) throw CreateNotComputedException();

            double linkValue = 0.0;

            // The link value is the intercept plus the sum of the inputs times their coefficients,
            // and the result is the probability of the outcome coded 1.
            linkValue = Parameters[0].Value;
            for (int i = 1; i < Parameters.Count; i++) {
                linkValue += independentValues[i - 1] * Parameters[i].Value;
            }
            return Logistic(linkValue);
        }

        /// <summary>
        /// Computes predictions from a model.
        /// </summary>
        /// <param name="independentValues">The independent values.</param>
        /// <returns>A vector of dependent values.</returns>
        public DenseVector Predict(Matrix independentValues) {
            if (independentValues == null) throw new ArgumentNullException("independentValues");
            if (!Computed) throw CreateNotComputedException();

            DenseVector bestFitParameters = this.BestFitParameters;
            // The parameter vector includes the intercept, so the matrix needs a leading column of
            // ones, in the same layout as ObservationMatrix.
            DenseVector linkValues = (DenseVector)(independentValues * bestFitParameters);
            return (DenseVector)linkValues.MapInPlace(logisticFunction);
        }
        #endregion Predictions

        /// <summary>
        /// Gets the information matrix, which is the negative of the
        /// second derivative of the log-likelihood with respect to the parameters.
        /// </summary>
        /// <returns>Information matrix.</returns>
        public SymmetricMatrix GetInformationMatrix() {
            if (!Computed) throw CreateNotComputedException();
            return informationMatrix;
        }

        /// <summary>
        /// Gets the covariance matrix of the parameters.
        /// </summary>
        /// <returns>Covariance matrix.</returns>
        public SymmetricMatrix GetCovarianceMatrix() {
            if (!Computed) throw CreateNotComputedException();
            return covarianceMatrix;
        }

        /// <summary>
        /// Solver target: the gradient of the negative log-likelihood, X^T * w(p - y). Its root is
        /// the maximum-likelihood estimate.
        /// </summary>
        private Vector ComputeBinaryFunctionValue_Dogleg(Vector x, Vector result) {
            if (result == null) result = Vector.Create(observations.ColumnCount);

            // linkValues is overwritten in place. After the next line it holds the fitted
            // probabilities, not the linear predictor. The Jacobian and the likelihood read it in
            // that form.
            observations.AddProductToVector(1.0, x, TransposeOperation.None, 0, linkValues);
            Vector probabilities = linkValues.MapInPlace(logisticFunction);
            linkValues.CopyTo(this.residuals);
            this.residuals.SubtractInPlace(values);
            if (cases != null) {
                residuals.ElementwiseMultiplyInPlace(cases);
            }
            // Writes into the result vector, so the solver must pass a dense vector or null.
            observations.AddProductToVector(1.0, this.residuals, TransposeOperation.Transpose, 0, (DenseVector)result);
            return result;
        }

        /// <summary>
        /// Solver Jacobian: X^T W X with W = w * p(1 - p). It reads the probabilities left in
        /// linkValues by the most recent target evaluation, so it is only correct when it follows a
        /// target call at the same point.
        /// </summary>
        private Matrix ComputeBinaryJacobian_Dogleg(Vector x, Matrix result) {
            SymmetricMatrix symmetrix_result = result as SymmetricMatrix;
            if (symmetrix_result == null) symmetrix_result = Matrix.CreateSymmetric(observations.ColumnCount);
            else symmetrix_result.SetToZero();
            int i = 0;
            if (this.cases == null) {
                foreach (DenseVector row in observations.Rows) {
                    // Each row adds p(1 - p) times the outer product of that row. For example, p =
                    // 0.8 gives a weight of 0.16.
                    symmetrix_result.AddOuterProduct(linkValues[i] * (1 - linkValues[i]), row);
                    i++;
                }
            } else {
                foreach (DenseVector row in observations.Rows) {
                    symmetrix_result.AddOuterProduct(
                        cases[i] * linkValues[i] * (1 - linkValues[i]), row);
                    i++;
                }
            }
            return symmetrix_result;
        }

        private void ComputeBinaryModel() {
            linkValues = Vector.Create(IndependentVariables.Observations.Count);
            this.residuals = Vector.Create(IndependentVariables.Observations.Count);
            // Residual degrees of freedom are observations minus coefficients. For example, 50
            // observations and 3 coefficients give 47.
            df = IndependentVariables.Observations.Count - observations.ColumnCount;

            DoglegSystemSolver solver = new DoglegSystemSolver();
            solver.TargetFunction = ComputeBinaryFunctionValue_Dogleg;
            solver.JacobianFunction = ComputeBinaryJacobian_Dogleg;
            DenseVector initialGuess = Vector.Create(observations.ColumnCount);

            // The start value for column j is 1 / (column count * max(1, standard deviation)). The
            // intercept column has a standard deviation of 0, so it starts at 1 / column count.
            // For example, with 3 columns it starts at 1/3.
            for (int j = 0; j < initialGuess.Length; j++) {
                initialGuess[j] = 1.0 / (observations.ColumnCount
                    * Math.Max(1, Stats.StandardDeviation(observations.GetColumn(j))));
            }
            double sumGuess = 0;
            // Each slope is divided again by max(1, variable standard deviation), which keeps the
            // starting link values moderate for widely spread inputs.
            for (int j = 0; j < IndependentVariables.Count; j++) {
                NumericalVariable xVariable = (NumericalVariable)IndependentVariables[j];
                sumGuess += initialGuess[j + 1] = initialGuess[j + 1]
                    / Math.Max(1, xVariable.StandardDeviation);
            }
            // The intercept starts at minus the sum of the slopes, so the starting link is 0 and p
            // is 0.5 when every input equals 1.
            initialGuess[0] = -sumGuess;
            solver.InitialGuess = initialGuess;

            solver.Solve();
            parameters = solver.CurrentPoint;
            // Evaluating at the final point refreshes the probabilities in linkValues. The
            // information matrix below and the likelihood methods depend on them.
            this.ComputeBinaryFunctionValue_Dogleg(this.parameters, null);

            // The information matrix is the Hessian of the negative log-likelihood.
            this.informationMatrix = (SymmetricMatrix)this.ComputeBinaryJacobian_Dogleg(this.parameters, null);
            // The covariance is the inverse of the information matrix. Its diagonal gives the
            // squared standard errors that are used for standard normal (z) tests.
            this.covarianceMatrix = (SymmetricMatrix)this.informationMatrix.GetInverse();

            this.estimationStatus = solver.Status;

            for (int i = 0; i < observations.ColumnCount; i++) {
                Variable indVariable = null;
                string name = null;
                if (i > 0) {
                    indVariable = IndependentVariables[i - 1];
                    name = indVariable.Name;
                } else {
                    name = interceptParameterName;
                }
                double estimate = this.parameters[i];
                double stdError = Math.Sqrt(this.covarianceMatrix[i, i]);
                Parameters.Add(new Parameter(name, indVariable, estimate,
                    stdError, NormalDistribution.Standard));
            }
        }

        /// <summary>
        /// Parameters are stored as an nparams x nequations column-major matrix: column e holds the
        /// intercept and slopes of equation e.
        /// </summary>
        private Vector ComputeNominalFunctionValue_Dogleg(Vector x, Vector result) {
            int ncases = this.observations.RowCount;
            int nparams = this.observations.ColumnCount;
            int nequations = this.indicatorVariables.Length;

            DenseVector xVector = x.AsDenseVector();
            // linkValueMatrix is a matrix over the storage of x. It is rebuilt only when the
            // solver hands over a different array.
            if (linkValueMatrix == null
                || xVector.StorageArray != linkValueMatrix.StorageArray) {
                linkValueMatrix = Matrix.Create(nparams, nequations, xVector.StorageArray,
                    MatrixElementOrder.ColumnMajor, true);
            }

            if (result == null) result = Vector.Create(nparams * nequations);
            DenseVector resultVector = result.AsDenseVector();
            // indicatorMatrix2 is a matrix over the result storage, so the final product writes
            // the gradient straight into the result.
            if (indicatorMatrix2 == null
                || resultVector.StorageArray != indicatorMatrix2.StorageArray) {
                indicatorMatrix2 = Matrix.Create(nparams, nequations, resultVector.StorageArray,
                    MatrixElementOrder.ColumnMajor, true);
            }

            // Compute the link functions from the linear parameters
            Extreme.Mathematics.CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(
                TransposeOperation.None,
                TransposeOperation.None,
                ncases, nequations, nparams, 1.0,
                observations.Storage, linkValueMatrix.Storage, 0, indicatorMatrix.Storage);

            // Exponentiate the link functions
            indicatorMatrix.MapInPlace(Math.Exp);

            // Scale so the probabilities sum to 1, and we got ourselves an indicator
            // probability matrix.
            indicatorMatrix.UnscaleRows(1 + indicatorMatrix.GetRowSums());

            // Subtract actual indicator values
            this.linkValues.CopyTo(this.residuals);
            this.residuals.SubtractInPlace(values);

            // Reweight the residuals
            if (cases != null) {
                // A stride-m view starting at j visits case j in every equation column, so each
                // case's residuals are scaled by its weight.
                int m = cases.Length;
                for (int j = 0; j < cases.Length; j++) {
                    Extreme.Mathematics.CoreImplementations.LinearAlgebra.MultiplyInPlace(nequations, cases[j],
                        residuals.Storage.From(j, m));
                }
            }
            // Premultiply with the observation matrix.
            Extreme.Mathematics.CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(
                TransposeOperation.Transpose,
                TransposeOperation.None,
                nparams, nequations, ncases, 1.0,
                observations.Storage, residuals.Storage.AsArray2D(ncases), 0,
                indicatorMatrix2.Storage);

            return result;
        }

        /// <summary>
        /// Hessian blocks of size nparams for each pair of equations (r, s). Diagonal blocks use
        /// p_r(1 - p_r) xx^T and off-diagonal blocks use -p_r p_s xx^T. Only blocks with s &lt;= r
        /// are filled, and the symmetric storage supplies the rest.
        /// </summary>
        private Matrix ComputeNominalJacobian_Dogleg(Vector x, Matrix result) {
            int ncases = this.observations.RowCount;
            int nparams = this.observations.ColumnCount;
            int nequations = this.indicatorVariables.Length;
            SymmetricMatrix symmetric_result = result as SymmetricMatrix;
            if (symmetric_result == null) {
                symmetric_result =
                    Matrix.CreateSymmetric(nparams * nequations);
            } else {
                symmetric_result.SetToZero();
            }

            int casenumber = 0;
            DenseMatrix observationMatrix = Matrix.Create(nparams, nparams);
            double[] result_storage = ((IDoubleStorage)symmetric_result).StorageArray;
            foreach (DenseVector observation in observations.Rows) {
                observationMatrix.SetToZero();
                observationMatrix.AddOuterProduct(observation);
                for (int r = 0; r < nequations; r++) {
                    for (int s = 0; s <= r; s++) {
                        if (r == s) {
                            double coeff =
                                indicatorMatrix[casenumber, r]
                                * (1 - indicatorMatrix[casenumber, r]);
                            if (cases != null) coeff *= cases[casenumber];
                            for (int k = 0; k < nparams; k++) {
                                Extreme.Mathematics.CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(k + 1,
                                    coeff, observationMatrix.Storage.Column(k),
                                    symmetric_result.Storage.ColumnFrom(r * nparams, r * nparams + k));
                            }
                        } else {
                            double coeff =
                                -(indicatorMatrix[casenumber, r]
                                * indicatorMatrix[casenumber, s]);
                            if (cases != null) coeff *= cases[casenumber];
                            for (int k = 0; k < nparams; k++) {
                                Extreme.Mathematics.CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(
                                    nparams, coeff, observationMatrix.Storage.Column(k),
                                    symmetric_result.Storage.ColumnFrom(s * nparams, r * nparams + k)
                                    );
                            }
                        }
                    }
                }
                casenumber++;
            }

            return symmetric_result;
        }

        private void ComputeNominalModel() {
            int ncases = IndependentVariables.Observations.Count;
            int nparams = this.observations.ColumnCount;
            int nequations = this.indicatorVariables.Length;

            indicatorMatrix =
                Matrix.Create(ncases, nequations);

            this.linkValues = Vector.Create(ncases * nequations, indicatorMatrix.StorageArray, true);
            this.residuals = Vector.Create(ncases * nequations);

            df = ncases - nparams * nequations;

            DoglegSystemSolver solver = new DoglegSystemSolver();
            solver.TargetFunction = ComputeNominalFunctionValue_Dogleg;
            solver.JacobianFunction = ComputeNominalJacobian_Dogleg;
            // Every equation gets the same start values. A slope starts at (1/nparams) / max(1,
            // |mean|), and each intercept starts at minus the sum of the slopes.
            DenseVector initialGuess = new ConstantVector(nparams * nequations, 1.0 / nparams).ToDenseVector();
            double sumGuess = 0;
            for (int j = 0; j < IndependentVariables.Count; j++) {
                NumericalVariable xVariable = (NumericalVariable)IndependentVariables[j];
                double guess = initialGuess[j + 1] /
                    Math.Max(1, Math.Abs(xVariable.Mean));
                sumGuess += guess;
                for (int k = 0; k < nequations; k++) {
                    initialGuess[j + 1 + nparams * k] = guess;
                }
            }
            for (int k = 0; k < nequations; k++) {
                initialGuess[nparams * k] = -sumGuess;
            }
            solver.InitialGuess = initialGuess;

            solver.Solve();
            parameters = solver.CurrentPoint;
            this.ComputeNominalFunctionValue_Dogleg(this.parameters, null);
            this.estimationStatus = solver.Status;

            // The information matrix is the Hessian of the log-likelihood.
            this.informationMatrix = (SymmetricMatrix)ComputeNominalJacobian_Dogleg(this.parameters, null);
            this.covarianceMatrix = (SymmetricMatrix)informationMatrix.GetInverse();

            CategoricalScale dependentScale = ((CategoricalVariable)this.DependentVariables[0]).Scale;
            // Parameter i belongs to equation i / nparams and variable i % nparams, where 0 is the
            // intercept. For example, with nparams = 3, index 4 is variable 1 in equation 1.
            for (int i = 0; i < nparams * nequations; i++) {
                Variable indVariable = null;
                string name = null;
                if (i % nparams > 0) {
                    indVariable = IndependentVariables[i % nparams - 1];
                    name = String.Format("{0}({1})", indVariable.Name, dependentScale[i / nparams]);
                } else {
                    name = String.Format("{0}({1})", interceptParameterName, dependentScale[i / nparams]);
                }
                double estimate = this.parameters[i];
                double stdError = Math.Sqrt(this.covarianceMatrix[i, i]);
                Parameters.Add(new Parameter(name, indVariable, estimate,
                    stdError, NormalDistribution.Standard));
            }
        }

        /// <summary>
        /// Gets the status return from the estimation algorithm.
        /// </summary>
        /// <value>The estimation status.</value>
        /// <remarks><para>While convergence to a global optimum is guaranteed for logistic models,
        /// the rate of convergence may be slow for the Dogleg algorithm, and especially for
        /// small data sets.</para>
        /// </remarks>
        public AlgorithmStatus ConvergenceStatus {
            get { return estimationStatus; }
        }

        /// <summary>
        /// Gets the log-likelihood of the estimated model.
        /// </summary>
        /// <returns>The logarithm of the likelihood.</returns>
        public override double GetLogLikelihood() {
            if (!Computed) throw CreateNotComputedException();
            if (this.logLikelihood > 0) {
                double logLikelihood = 0;
                double value;
                switch (method) {
                    case LogisticRegressionMethod.Binary:
                        if (cases == null) {
                            for (int i = 0; i < this.values.Length; i++) {
                                value = this.values[i];
                                // Terms whose factor is 0 are skipped so that a probability of
                                // exactly 0 or 1 does not add 0 * log(0).
                                if (value != 0.0)
                                    logLikelihood += value * Math.Log(linkValues[i]);
                                if (value != 1)
                                    logLikelihood += (1 - value) * Math.Log(1 - linkValues[i]);
                            }
                        } else {
                            for (int i = 0; i < this.values.Length; i++) {
                                value = this.values[i];
                                if (value != 0.0)
                                    logLikelihood += cases[i] * value * Math.Log(linkValues[i]);
                                if (value != 1)
                                    logLikelihood += cases[i] * (1 - value) * Math.Log(1 - linkValues[i]);
                            }
                        }
                        break;
                    case LogisticRegressionMethod.Nominal:
                        int i_case = 0;
                        foreach (Vector ob in observations.Rows) {
                            int i_indicator = 0;
                            // The 1 is exp(0) for the reference category in the softmax
                            // denominator.
                            double denominatorSum = 1;
                            foreach (Vector par in this.linkValueMatrix.Columns) {
                                double l = par.DotProduct(ob);
                                // Only the equation of the observed level adds its link value.
                                // Observations in the reference level add none.
                                if (this.indicatorVariables[i_indicator][i_case] != 0.0) {
                                    if (cases == null) logLikelihood += l;
                                    else logLikelihood += cases[i_case] * l;
                                }
                                denominatorSum += Math.Exp(l);
                                i_indicator++;
                            }
                            if (cases == null) logLikelihood -= Math.Log(denominatorSum);
                            else logLikelihood -= cases[i_case] * Math.Log(denominatorSum);
                            i_case++;
                        }
                        break;
                }
                this.logLikelihood = logLikelihood;
            }
            return this.logLikelihood;
        }

        /// <summary>
        /// Gets the log-likelihood of a 'base' model, used in some statistics.
        /// </summary>
        /// <remarks>For binary logistic regression, the 'base' model is a model in which the probability
        /// is assumed to be constant across the observations, and there are no independent variables.
        /// Thus, the base log-likelihood simply is that of the binomial distribution with parameter
        /// equal to the mean probability - i.e. the ratio of observations in the 'success' outcome
        /// to the total number of observations.</remarks>
        public double GetBaseLogLikelihood() {
            if (!Computed) throw CreateNotComputedException();
            if (this.baseLogLikelihood > 0) {
                double successProbability;
                double logLikelihood;
                double sumOfValues;
                switch (method) {
                    case LogisticRegressionMethod.Binary:
                        sumOfValues = 0;
                        double sumOfCases = 0;
                        if (cases == null) {
                            sumOfCases = values.Length;
                            for (int i = 0; i < values.Length; i++) {
                                sumOfValues += values[i];
                            }
                        } else {
                            for (int i = 0; i < values.Length; i++) {
                                sumOfCases += cases[i];
                                sumOfValues += cases[i] * values[i];
                            }
                        }
                        // The base model uses one success rate p = weighted sum of outcomes /
                        // total weight. For example, 30 successes out of 100 give p = 0.3.
                        successProbability = sumOfValues / sumOfCases;
                        logLikelihood = sumOfValues * Math.Log(successProbability)
                            + (sumOfCases - sumOfValues) * Math.Log(1 - successProbability);
                        this.baseLogLikelihood = logLikelihood;
                        break;
                    case LogisticRegressionMethod.Nominal:
                        // With no predictors the fitted odds of level i against the reference are
                        // c_i / c_ref. The system n*q_i - c_i * sum(q) = c_i gives exactly those
                        // odds. For example, counts 2 and 3 out of 10 give a reference count of 5,
                        // and q = 0.4 and 0.6.
                        int i_levels = indicatorVariables.Length;
                        int i_cases = indicatorVariables[0].Length;
                        Matrix linkValues = Matrix.Create(i_levels, i_levels);
                        Vector counts = Vector.Create(i_levels);
                        for (int i_level = 0; i_level < indicatorVariables.Length; i_level++) {
                            counts[i_level] = indicatorVariables[i_level].Sum;
                            linkValues.GetRow(i_level).SetValue(-counts[i_level]);
                            linkValues[i_level, i_level] += i_cases;
                        }
                        Vector probabilities = linkValues.Solve(counts);
                        // The multinomial log-likelihood is written in odds form: sum c_i log q_i
                        // - n log(1 + sum q).
                        logLikelihood = counts.DotProduct(Vector.Log(probabilities)) - i_cases * Math.Log(1 + probabilities.Sum());
                        this.baseLogLikelihood = logLikelihood;
                        break;
                    default:
                        throw new NotSupportedException();
                }
            }
            return this.baseLogLikelihood;
        }

        /// <summary>
        /// Performs a likelihood ratio test on the goodness of fit of the logistic model.
        /// </summary>
        /// <returns>A <see cref="SimpleHypothesisTest"/> object.</returns>
        public SimpleHypothesisTest GetLikelihoodRatioTest() {
            if (!Computed) throw CreateNotComputedException();
            switch (method) {
                case LogisticRegressionMethod.Binary:
                    return new SimpleHypothesisTest(
                        2 * (GetLogLikelihood() - GetBaseLogLikelihood()),
                        new ChiSquareDistribution(Parameters.Count - 1));
                case LogisticRegressionMethod.Nominal:
                    // The base model keeps one intercept per equation, so the degrees of freedom
                    // are the parameter count minus the number of equations.
                    int numberOfClasses = indicatorVariables.Length;
                    return new SimpleHypothesisTest(
                        2 * (GetLogLikelihood() - GetBaseLogLikelihood()),
                        new ChiSquareDistribution(Parameters.Count - numberOfClasses));
                default:
                    throw new NotSupportedException();
            }
        }

        /// <summary>
        /// Performs a likelihood ratio test of one logistic model against a 'base' model,
        /// which is nested.
        /// </summary>
        /// <param name="nestedModel">The nested model.</param>
        /// <returns>An object representing the result of the test.</returns>
        public SimpleHypothesisTest GetLikelihoodRatioTest(LogisticRegressionModel nestedModel) {
            if (nestedModel == null) throw new ArgumentNullException("nestedModel");
            if (!Computed) throw CreateNotComputedException();
            if (!nestedModel.Computed) throw CreateNotComputedException();
            // Containment is checked by the base model class. The degrees of freedom are the
            // difference in parameter counts.
            if (!this.Contains(nestedModel))
                throw new ArgumentException("This model must be a superset of nestedModel.");
            return new SimpleHypothesisTest(
                2 * (GetLogLikelihood() - nestedModel.GetLogLikelihood()),
                new ChiSquareDistribution(Parameters.Count - nestedModel.Parameters.Count));
        }

        /// <summary>
        /// Performs Wald's test on the model.
        /// </summary>
        public SimpleHypothesisTest GetWaldTest() {
            if (!Computed) throw CreateNotComputedException();
            Vector information = (Matrix)GetInformationMatrix() * this.parameters;
            return new SimpleHypothesisTest(information.DotProduct(this.parameters),
                new ChiSquareDistribution(information.Length));
        }

        /// <summary>
        /// Performs a Pearson goodness of fit test.
        /// </summary>
        public SimpleHypothesisTest GetPearsonGoodnessOfFitTest() {
            if (!Computed) throw CreateNotComputedException();
            double sumOfSquares = 0;
            for (int k = 0; k < values.Length; k++) {
                double v = values[k] - linkValues[k];
                sumOfSquares += v * v / (linkValues[k] * (1 - linkValues[k]));
            }
            // The degrees of freedom count the observations minus the parameters, less one more.
            double df = DependentVariable.Length - Parameters.Count - 1;
            return new SimpleHypothesisTest(
                sumOfSquares, new ChiSquareDistribution(df));
        }

        /// <summary>
        /// Performs a 'partial' or 'segment' test of a number of parameters in the logistic model,
        /// using the Wald method.
        /// </summary>
        /// <param name="indexes">A set of indexes to the parameters to be tested.</param>
        /// <returns>The result is returned as a <see cref="SimpleHypothesisTest"/> object.</returns>
        public SimpleHypothesisTest GetWaldTest(int[] indexes) {
            if (!Computed) throw CreateNotComputedException();
            if (indexes == null) throw new ArgumentNullException("indexes");

            DenseVector subparameters = Vector.Create(this.parameters.Length);
            Array.Sort(indexes, 0, indexes.Length);
            for (int i = 0; i < indexes.Length; i++) {
                subparameters[indexes[i]] = this.parameters[indexes[i]];
            }

            Vector information = (Matrix)GetInformationMatrix() * subparameters;
            return new SimpleHypothesisTest(information.DotProduct(subparameters),
                new ChiSquareDistribution(indexes.Length));
        }

        /// <summary>
        /// Gets McFadden's Pseudo-R-squared.
        /// </summary>
        public double GetMcFaddenPseudoRSquared() {
            if (!Computed) throw CreateNotComputedException();
            return 1.0 - GetLogLikelihood() / GetBaseLogLikelihood();
        }

        /// <summary>
        /// Gets Cox and Snell's Pseudo-R-squared.
        /// </summary>
        public double GetCoxAndSnellPseudoRSquared() {
            if (!Computed) throw CreateNotComputedException();
            return 1.0 - Math.Exp(
                -2 * (GetLogLikelihood() - GetBaseLogLikelihood()) / DependentVariable.Length);
        }

        /// <summary>
        /// Gets Nagelkerke's Pseudo-R-squared.
        /// </summary>
        public double GetNagelkerkePseudoRSquared() {
            if (!Computed) throw CreateNotComputedException();
            // Cox-Snell divided by its largest possible value, 1 - exp(2 * base log-likelihood /
            // n), which scales the result so that 1 can be reached.
            return GetCoxAndSnellPseudoRSquared()
                / (1 - Math.Exp(2 * GetBaseLogLikelihood() / DependentVariable.Length));
        }

        /// <summary>
        /// Generates and returns a string summarizing the logistic regression model.
        /// </summary>
        /// <param name="options">Options for the summarization.</param>
        /// <returns>Returns a string summarizing the model.</returns>
        /// <remarks><para>There are currently no options defined, so the summaries returned
        /// will be identical, regardless of the options specified.</para></remarks>
        public override string Summarize(SummaryOptions options) {
            StringBuilder result = new StringBuilder();
            // Fragments are appended without line breaks.
            result.AppendFormat("# observations: {0}", DependentVariable.Length);
            if (Computed) {
                SimpleHypothesisTest test = GetLikelihoodRatioTest();
                result.AppendFormat("LR Chi2({0}): {1:F4} (Prob. > Chi2 = {2:F4}",
                    Parameters.Count - 1, test.Statistic, test.PValue);
                result.AppendFormat("McFadden R2:    {0,12:F4}        Log-likelihood: {1,12:F2}",
                    GetMcFaddenPseudoRSquared(), GetLogLikelihood());
                result.AppendFormat("Nagelkerke R2:  {0,12:F4}        AIC:            {1,12:F2}",
                    GetNagelkerkePseudoRSquared(), GetAkaikeInformationCriterion());
                result.AppendFormat("Cox-Snell R2:   {0,12:F4}        BIC:            {1,12:F2}",
                    GetCoxAndSnellPseudoRSquared(), GetBayesianInformationCriterion());

                result.Append(new string('=', 78));
                foreach (Parameter par in Parameters) {
                    result.Append(par.ToString());
                }
                result.Append(new string('=', 78));
            }
            return result.ToString();
        }
    }
}
