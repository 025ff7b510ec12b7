using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using Extreme.Mathematics;
using Extreme.Mathematics.LinearAlgebra;


namespace Extreme.Statistics.Multivariate
{
    /// <summary>
    /// Represents a factor analysis.
    /// </summary>
    public class FactorAnalysis : MultivariateModel
    {

        #region Private fields

        /// <summary>
        /// Stores a value indicating whether the correlation/co-variance matrix is to be standardized.
        /// </summary>
        bool standardize = false;

        /// <summary>
        /// Stores a value indicating the number of factors to be extracted.
        /// </summary>
        int K;

        /// <summary>
        /// Stores a value indicating the number of variables in the factor analysis.
        /// </summary>
        int P;

        /// <summary>
        /// Contains the communalities (commonality?) of the variables.
        /// </summary>
        Vector communalities;

        /// <summary>
        /// Contains the initial commonality estimates of the variables.
        /// </summary>
        Vector initialCommonalities;

        /// <summary>
        /// Contains the eigenvalues of the correlation or covariance matrix.
        /// </summary>
        DenseVector eigenvalues;

        /// <summary>
        /// Contains the correlation or covariance matrix of the dataset.
        /// </summary>
        SymmetricMatrix correlationMatrix;

        /// <summary>
        /// Contains an unrotated factor loadings matrix.
        /// </summary>
        Matrix loadingsMatrix;

        /// <summary>
        /// Contains a rotated factor loadings matrix, or an unrotated loading matrix
        /// if no rotation is applied.
        /// </summary>
        Matrix patternMatrix;

        /// <summary>
        /// Contains the structure matrix.
        /// </summary>
        Matrix structureMatrix;

        /// <summary>
        /// Contains the factor correlation matrix, for a rotation result that results
        /// in an oblique solution.
        /// </summary>
        SymmetricMatrix factorCorrelationMatrix;

        /// <summary>
        /// Contains the factor score coefficient matrix (factor weight matrix).
        /// </summary>
        Matrix factorScoreCoefficientMatrix;

        /// <summary>
        /// Contains the transformation matrix used to calculate a rotated loadings
        /// matrix from an unrotated one.
        /// </summary>
        Matrix factorTransformationMatrix;

        /// <summary>
        /// Contains the correlation matrix reproduced from the factors.
        /// </summary>
        SymmetricMatrix reproducedCorrelationMatrix;

        /// <summary>
        /// Contains unrotated factors.
        /// </summary>
        ReadOnlyCollection<Factor> unrotatedFactors;

        /// <summary>
        /// Contains rotated factors.
        /// </summary>
        ReadOnlyCollection<Factor> rotatedFactors;

        /// <summary>
        /// Contains the variance explained by each factor.
        /// </summary>
        internal DenseVector variances;

        /// <summary>
        /// Contains the proportion of the total variance explained by each factor.
        /// </summary>
        internal DenseVector varianceProportions;

        /// <summary>
        /// Contains the cumulative proportion of the total variance explained by the factors.
        /// </summary>
        internal DenseVector cumulativeVarianceProportions;

        /// <summary>
        /// Stores the factor analysis method to use.
        /// </summary>
        FactorMethod method = FactorMethod.Correlation;

        /// <summary>
        /// Stores the factor count method to use.
        /// </summary>
        FactorCountMethod countMethod = FactorCountMethod.Fixed;

        /// <summary>
        /// Stores the factor extraction method.
        /// </summary>
        FactorExtractionMethod extractionMethod = FactorExtractionMethod.IterativePrincipalAxis;

        /// <summary>
        /// Stores the factor rotation method.
        /// </summary>
        FactorRotationMethod rotationMethod = FactorRotationMethod.Varimax;

        /// <summary>
        /// Stores the factor score method.
        /// </summary>
        FactorScoreMethod scoreMethod = FactorScoreMethod.None;

        /// <summary>
        /// The maximum number of iterations in the factor extraction phase
        /// (applies only to iterative methods).
        /// </summary>
        int factorExtractionMaxIterations = 1000;

        /// <summary>
        /// The tolerance in the factor extraction phase (applies only to methods
        /// that do not used closed-form sollutions).
        /// </summary>
        double factorExtractionTolerance = 1e-3;

        /// <summary>
        /// The maximum number of iterations in the rotation phase.
        /// </summary>
        int rotationMaxIterations = 1000;

        /// <summary>
        /// The tolerance in the rotation phase.
        /// </summary>
        double rotationTolerance = 0.00001;

        /// <summary>
        /// Stores the power in the Promax procedure.
        /// </summary>
        double promaxPower = 3.0;

        /// <summary>
        /// Stores the value of the factor threshold.
        /// </summary>
        double factorThreshold = 1.0;

        #endregion

        #region Constructors and Destructors

        /// <summary>
        /// Initializes a new instance of the <see cref="FactorAnalysis" /> class from 
        /// a <see cref="VariableCollection" /> object and the name of the numerical 
        /// variables to use.
        /// </summary>
        /// <param name="data">The variable collection.</param>
        /// <param name="variableNames">The variable names.</param>
        public FactorAnalysis(VariableCollection data, string[] variableNames)
            : base(data, variableNames) { }

        /// <summary>
        /// Initializes a new instance of the <see cref="FactorAnalysis" /> class from 
        /// a <see cref="DataTable" /> object and the name of the numerical 
        /// variables to use.
        /// </summary>
        /// <param name="data">The data table.</param>
        /// <param name="variableNames">The variable names.</param>
        public FactorAnalysis(System.Data.DataTable data, string[] variableNames)
            : base(data, variableNames) { }

        /// <summary>
        /// Initializes a new instance of the <see cref="FactorAnalysis" /> class from 
        /// a <see cref="Matrix" /> object.
        /// </summary>
        /// <param name="data">The data matrix.</param>
        public FactorAnalysis(Matrix data)
            : base(data) { }

        /// <summary>
        /// Initializes a new instance of the <see cref="FactorAnalysis" /> class from 
        /// a <see cref="SymmetricMatrix" /> object.
        /// </summary>
        /// <param name="data">The correlation or co-variance matrix.</param>
        /// <param name="method">A <see cref="FactorMethod" /> value.</param>
        public FactorAnalysis(SymmetricMatrix data, FactorMethod method)
            : base((Matrix)null, (Matrix)null)
        {
            correlationMatrix = data;
            this.method = method;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="FactorAnalysis" /> class from 
        /// an array of <see cref="NumericalVariable" /> objects.
        /// </summary>
        /// <param name="variables">The array of variables.</param>
        public FactorAnalysis(NumericalVariable[] variables)
            : base(variables) { }

        #endregion

        #region Public properties

        /// <summary>
        /// Gets or sets the maximum number of iterations in the factor extraction phase
        /// (applies only to iterative methods).
        /// </summary>
        /// <value>An integer expressing the maximum number of iteration. The default value is 1000.</value>
        public int ExtractionPhaseMaxIterations { get { return factorExtractionMaxIterations; } set { factorExtractionMaxIterations = value; } }

        /// <summary>
        /// Gets or sets the tolerance in the factor extraction phase (applies only to methods
        /// that do not used closed-form sollutions).
        /// </summary>
        /// <value>The threshold value for the change in factor extraction transformation matrix</value>
        public double ExtractionPhaseTolerance { get { return factorExtractionTolerance; } set { factorExtractionTolerance = value; } }

        /// <summary>
        /// Gets or sets the maximum number of iterations in the rotation phase.
        /// </summary>
        /// <value>An integer expressing the maximum number of iteration. The default value is 1000.</value>
        public int RotationPhaseMaxIterations { get { return rotationMaxIterations; } set { rotationMaxIterations = value; } }

        /// <summary>
        /// Gets or sets the convergence tolerance in the rotation phase.
        /// </summary>
        /// <value>The threshold value for the change in factor rotation transformation matrix</value>
        public double RotationPhaseTolerance { get { return rotationTolerance; } set { rotationTolerance = value; } }

        /// <summary>
        /// Gets or sets the factor analysis method to use.
        /// </summary>
        /// <value>A member of the <see cref="FactorMethod" /> enumeration.</value>
        public FactorMethod Method { get { return method; } set { method = value; } }

        /// <summary>
        /// Gets or sets the factor count method to use.
        /// </summary>
        /// <value>A member of the <see cref="FactorCountMethod" /> enumeration, expressing the method used to determine the number of factors extracted.</value>
        public FactorCountMethod FactorCountMethod { get { return countMethod; } set { countMethod = value; } }

        /// <summary>
        /// Gets or sets the factor extraction method.
        /// </summary>
        /// <value>A member of the <see cref="FactorExtractionMethod" /> enumeration, expressing the method
        /// used to extract factors from the correlation or covariance matrix.</value>
        public FactorExtractionMethod ExtractionMethod { get { return extractionMethod; } set { extractionMethod = value; } }

        /// <summary>
        /// Gets or sets the factor rotation method.
        /// </summary>
        /// <value>A member of the <see cref="FactorRotationMethod" /> enumeration, expressing the method used
        /// for factor rotations.</value>
        public FactorRotationMethod RotationMethod { get { return rotationMethod; } set { rotationMethod = value; } }

        /// <summary>
        /// Gets or sets the factor score method.
        /// </summary>
        /// <value>A member of the <see cref="FactorScoreMethod" /> enumeration, expressing the factor score method.</value>
        public FactorScoreMethod FactorScoreMethod { get { return scoreMethod; } set { scoreMethod = value; } }

        /// <summary>
        /// Gets or sets the power to use in the Promax factor rotation method.
        /// </summary>
        public double PromaxPower { get { return promaxPower; } set { if (value <= 1) throw new ArgumentOutOfRangeException("value"); promaxPower = value; } }

        /// <summary>
        /// Gets or sets the the number of factors.
        /// </summary>
        /// <value>The number of factors to extract, if known. This property has no effect when
        /// running Bartlett's test for the appropriate number of factors.</value>
        public int NumberOfFactors { get { return K; } set { K = value; } }

        /// <summary>
        /// Gets or sets a threshold value used to assess whether a factor is extracted or not.
        /// </summary>
        /// <value>The threshold value to use in methods that determine the number of eigenvalues
        /// to extract using a cut-off threshold.</value>
        public double FactorThreshold { get { return factorThreshold; } set { factorThreshold = value; } }

        /// <summary>
        /// Gets or sets a value indicating whether the variables are standardized.
        /// </summary>
        /// <remarks>This property cannot be changed after the model has been computed.</remarks>
        public bool Standardize
        {
            get { return standardize; }
            set
            {
                if (Computed) throw new InvalidOperationException();
                standardize = value;
            }
        }

        /// <summary>
        /// Gets the unrotated factors obtained from this model.
        /// </summary>
        /// <returns>A readonly collection of <see cref="Factor" /> objects.</returns>
        public ReadOnlyCollection<Factor> GetUnrotatedFactors()
        {
            if (unrotatedFactors == null)
            {
                Factor[] factors = new Factor[K];
                for (int k = 0; k < factors.Length; k++)
                    factors[k] = new Factor(this, k, false);
                unrotatedFactors = new ReadOnlyCollection<Factor>(factors);
            }
            return unrotatedFactors;
        }

        /// <summary>
        /// Gets the rotated factors obtained from this model.
        /// </summary>
        /// <returns>A readonly collection of <see cref="Factor" /> objects.</returns>
        public ReadOnlyCollection<Factor> GetRotatedFactors()
        {
            if (rotatedFactors == null)
            {
                if (rotationMethod == FactorRotationMethod.None)
                    rotatedFactors = GetUnrotatedFactors();
                else
                {
                    Factor[] factors = new Factor[K];
                    for (int k = 0; k < factors.Length; k++)
                        factors[k] = new Factor(this, k, true);
                    rotatedFactors = new ReadOnlyCollection<Factor>(factors);
                }
            }
            return rotatedFactors;
        }

        /// <summary>
        /// Gets the eigenvalues of the correlation or covariance matrix.
        /// </summary>
        /// <value>A <see cref="Vector" /> containing the eigenvalues.</value>
        public Vector Eigenvalues
        {
            get
            {
                // The stored eigenvalues are in ascending order, so this walks them backwards to
                // return them largest first.
                return eigenvalues.GetSubvector(eigenvalues.Length - 1, 0, -1);
            }
        }

        /// <summary>
        /// Gets the initial communality estimates.
        /// </summary>
        /// <value>In Principal Axis extraction, this is based on initial guesses of communality.
        /// In Maximum Likelihood and Alpha Factor extraction it reflects the squared multiple correlation
        /// for each variable.</value>
        public Vector InitialCommunalities
        {
            get { return initialCommonalities; }
        }

        /// <summary>
        /// Gets the communalities (or commonalities?) of the variables.
        /// </summary>
        /// <value>A <see cref="Vector" /> containing the communalities.</value>
        public Vector Communalities
        {
            get
            {
                return communalities;
            }
        }

        /// <summary>
        /// Gets the uniqueness of the variables.
        /// </summary>
        public Vector Uniqueness
        {
            get
            {
                return 1 - communalities;
            }
        }

        /// <summary>
        /// Gets the factor pattern matrix.
        /// </summary>
        /// <remarks>If no rotation method is in place, the pattern matrix is equal
        /// to the unrotated factor loadings matrix.</remarks>
        public Matrix PatternMatrix
        {
            get { return patternMatrix; }
        }

        /// <summary>
        /// Gets the (unrotated) factor loadings matrix.
        /// </summary>
        public Matrix LoadingsMatrix
        {
            get { return loadingsMatrix; }
        }

        /// <summary>
        /// Gets the factor loadings matrix.
        /// </summary>
        public Matrix RotatedLoadingsMatrix
        {
            get { return patternMatrix; }
        }

        /// <summary>
        /// Gets the structure matrix.
        /// </summary>
        public Matrix StructureMatrix
        {
            get { return structureMatrix; }
        }

        /// <summary>
        /// Gets the factor transformation matrix.
        /// </summary>
        public Matrix FactorTransformationMatrix
        {
            get { return factorTransformationMatrix; }
        }

        /// <summary>
        /// Gets the factor score coefficient matrix.
        /// </summary>
        public Matrix FactorScoreCoefficientMatrix
        {
            get { return factorScoreCoefficientMatrix; }
        }

        /// <summary>
        /// Gets the factor correlation matrix.
        /// </summary>
        public SymmetricMatrix FactorCorrelationMatrix
        {
            get { return factorCorrelationMatrix; }
        }

        /// <summary>
        /// Gets a value indicating whether the factor rotation is orthogonal.
        /// </summary>
        public bool IsOrthogonalRotation
        {
            get
            {
                switch (rotationMethod)
                {
                    case FactorRotationMethod.None:
                    case FactorRotationMethod.Varimax:
                    case FactorRotationMethod.Equamax:
                    case FactorRotationMethod.Quartimax:
                        return true;
                    default:
                        return false;
                }
            }
        }

        /// <summary>
        /// Gets a value indicating whether the factor rotation is oblique.
        /// </summary>
        public bool IsObliqueRotation
        {
            get
            {
                switch (rotationMethod)
                {
                    case FactorRotationMethod.Promax:
                        return true;
                    default:
                        return false;
                }
            }
        }

        #endregion

        #region Principal Components Factor Extraction Algorithm

        /// <summary>
        /// Determines the number of factors, based on the factor count method to use.
        /// </summary>
        /// <param name="eigens">The eigenvalues to consider.</param>
        private void DetermineNumberOfFactors(Vector eigens)
        {
            // The full eigenvalue vector is stored here, because Eigenvalues and ComputeVariance
            // read it after the method returns.
            eigenvalues = eigens.AsDenseVector();

            switch (countMethod)
            {
                // A fixed count keeps the K that was set through NumberOfFactors.
                case FactorCountMethod.Fixed:
                    break;

                // A factor is kept when its eigenvalue is above the threshold. With the default
                // threshold of 1.0 this is the eigenvalue-greater-than-one rule.
                case FactorCountMethod.Automatic:
                    K = 0;
                    for (int i = 0; i < eigens.Length; i++)
                        if (eigens[i] > factorThreshold) K++;
                    break;

                case FactorCountMethod.AutomaticRelativeToMean:
                    // The cutoff is scaled by the mean eigenvalue. With eigenvalues {3, 1, 0.5,
                    // 0.5} the mean is 1.25, so a threshold of 1.0 keeps only the factor with
                    // eigenvalue 3.
                    double cutoff = factorThreshold * Stats.Mean(eigens);
                    K = 0;
                    for (int i = 0; i < eigens.Length; i++)
                        if (eigens[i] > cutoff) K++;
                    break;

                case FactorCountMethod.All:
                    K = eigens.Length;
                    break;

                // An enum value with no case here ends in an exception instead of leaving K
                // unchanged.
                default: throw new ArgumentOutOfRangeException("FactorCountMethod");
            }
        }

        /// <summary>
        /// Prepares the method for factor analysis by creating the necessary structures
        /// and converting the data to the correct type.
        /// </summary>
        private void PrepareAnalysis()
        {
            int N;
            if (DependentVariables.Count == 0)
            {
                // A model built from a correlation or covariance matrix has no dependent
                // variables. If that matrix is missing too, the method returns early and leaves P
                // and the communalities untouched.
                if ((object)correlationMatrix == null) return;

                P = correlationMatrix.RowCount;
            }
            else
            {
                N = DependentVariables[0].Length;

                P = DependentVariables.Count;
                if (P == 0)
                    throw new InsufficientDataException(1);

                if (N == 0)
                    throw new InsufficientDataException(1);

                // Create the data matrix.
                DenseMatrix data = Matrix.Create(N, P);

                int j = 0;
                foreach (DenseVector column in data.Columns)
                {
                    NumericalVariable variable = (NumericalVariable)DependentVariables[j++];
                    variable.CopyTo(column);

                    // Standardize if desired.
                    if (standardize)
                        if (variable.StandardDeviation > variable.RootMeanSquare * 1.4901161193847656e-08)
                            column.MultiplyInPlace(1 / variable.StandardDeviation);
                }

                // Create the correlation or co-variance matrix.
                if (method == FactorMethod.Correlation)
                    correlationMatrix = Stats.CorrelationMatrix(data);
                else
                    correlationMatrix = Stats.CovarianceMatrix(data);
            }
            // The communalities start at zero with length P. The iterative extraction methods copy
            // their starting estimates into this vector.
            communalities = Vector.Create(P);
        }

        /// <summary>
        /// Computes the communalities after performing the extraction step.
        /// </summary>
        /// <param name="eigenDecomposition">The eigenvalue decomposition.</param>
        private void ComputeCommunalities(EigenvalueDecomposition eigenDecomposition)
        {
            eigenDecomposition.Decompose();
            Vector values = eigenDecomposition.RealEigenvalues;
            Matrix vectors = eigenDecomposition.RealEigenvectors;

            for (int j = 0; j < P; j++)
            {
                double comm = 0;
                Vector vectorJ = vectors.GetRow(j);

                // Communality is [Sum of j(th) eigenvalues] * [j(th) eigenvec]^2
                for (int i = P - K; i < P; i++)
                {
                    double valI = vectorJ[i];
                    // The absolute value is taken because a reduced matrix can have small negative
                    // eigenvalues, and those would lower the communality.
                    comm += Math.Abs(values[i]) * Elementary.Pow(valI, 2);
                }
                communalities[j] = comm;
            }
        }

        /// <summary>
        /// Compute the factor loadings from the eigenvalue decomposition.
        /// </summary>
        /// <param name="eigenDecomposition">The eigenvalue decomposition.</param>
        private void ComputeLoadings(EigenvalueDecomposition eigenDecomposition)
        {
            // Compute the unrotated loadings.
            loadingsMatrix = Matrix.Create(P, K);
            for (int k = 0; k < K; k++)
            {
                Vector vectorK = loadingsMatrix.GetColumn(k);
                //Copy eigenvector and scalar multiply with sqrt of eigenvalue.
                eigenDecomposition.RealEigenvectors.GetColumn(P - k - 1).CopyTo(vectorK);
                vectorK.MultiplyInPlace(Math.Sqrt(Math.Abs(eigenDecomposition.RealEigenvalues[P - k - 1])));
            }
        }

        /// <summary>
        /// Determines the principal component factors.
        /// </summary>
        private void PrincipalComponentFactors()
        {
            // Get the decomposition of the correlation matrix.
            EigenvalueDecomposition eigenDecomposition = correlationMatrix.GetEigenvalueDecomposition();

            // Determine the number of factors:
            DetermineNumberOfFactors(eigenDecomposition.RealEigenvalues);

            // Get the communalities.
            ComputeCommunalities(eigenDecomposition);

            // Compute the unrotated factor loadings matrix.
            ComputeLoadings(eigenDecomposition);

            // Compute initial communalities.
            if (method == FactorMethod.Covariance)
            {
                Vector variances = correlationMatrix.GetDiagonal();
                Vector sdevs = Vector.Sqrt(variances);
                Vector relativeCommunalities = communalities.Clone().ElementwiseDivideInPlace(variances);
                Matrix load = loadingsMatrix.Clone().UnscaleRows(sdevs);
            }

            initialCommonalities = communalities;
        }

        #endregion

        #region Iterative Principal Axis Factor Extraction Algorithm

        /// <summary>
        /// Determine the factors using the iterative principal axis method.
        /// </summary>
        private void IterativePrincipalAxis()
        {
            // k = iteration number
            SymmetricMatrix adjustedCorrelation = (SymmetricMatrix)correlationMatrix.Clone();
            EigenvalueDecomposition eigenDecomposition = null;

            // Initialize communalities as 1 - 1 / diag(R^-1)
            initialCommonalities = 1 - Vector.Reciprocal(correlationMatrix.GetInverse().GetDiagonal());
            initialCommonalities.CopyTo(communalities);

            // Determine the number of factors.
            DetermineNumberOfFactors(correlationMatrix.GetEigenvalues());

            for (int k = 0; k < factorExtractionMaxIterations; k++)
            {
                // Replace diagonal elements with communalities.
                Vector newCommunalities = communalities.CopyTo(adjustedCorrelation.GetDiagonal());

                // Get the decomposition of the adjusted correlation matrix.
                eigenDecomposition = adjustedCorrelation.GetEigenvalueDecomposition();

                // Determine the new communalities:
                ComputeCommunalities(eigenDecomposition);

                // Test for convergence.
                if ((adjustedCorrelation.GetDiagonal() - communalities).AbsoluteMax() < factorExtractionTolerance)
                    break;
            }

            // Compute the loadings.
            ComputeLoadings(eigenDecomposition);
        }

        #endregion

        #region Weighted Least Squares Factor Extraction Algorithm

        /// <summary>
        /// Determine the factors using the weighted least squares method.
        /// </summary>
        private void WeightedLeastSquares()
        {
            // Compute image covariance matrix: diag(R^-1)^-1 * R^-1 * diag(R^-1)^-1.
            Matrix imageMatrix = correlationMatrix.GetCholeskyDecomposition().LowerTriangularFactor.GetInverse();
            imageMatrix = SymmetricMatrix.FromOuterProduct(imageMatrix);
            Vector imageMatrixInverseDiagSqrt = Vector.Reciprocal(imageMatrix.GetDiagonal());
            initialCommonalities = 1 - imageMatrixInverseDiagSqrt;

            // The starting uniquenesses are 1/diag(R^-1) times (1 - K/(2P)). With K = 2 and P = 4
            // the factor is 0.75. K is still the value from before this method runs.
            Vector uniquenesses = imageMatrixInverseDiagSqrt.MultiplyInPlace(1 - (double)K / (2 * P));
            Vector uniquenessesSqrt;
            Vector zerosVector = Vector.Create(P);
            imageMatrixInverseDiagSqrt = Vector.Sqrt(imageMatrixInverseDiagSqrt);
            // The optimisation works on log-uniquenesses, so the uniquenesses that come back out
            // through Exp are always positive.
            uniquenessesSqrt = Vector.Log(imageMatrixInverseDiagSqrt); // Log uniquenesses
            DenseVector derivative = Vector.Create(P);
            Matrix hessian = Matrix.CreateSymmetric(P);

            double uniquenessesCost = double.MaxValue;

            bool needEigenvaluesCheck = true;
            EigenvalueDecomposition eigenDecomposition = null;
            for (int k = 0; k < factorExtractionMaxIterations; k++)
            {
                // Get the 'adjusted' correlation matrix
                var corellation = (SymmetricMatrix)imageMatrix.Clone();
                var adjustedCorrelation = corellation.ScaleRowsAndColumns(imageMatrixInverseDiagSqrt);
                eigenDecomposition = corellation.GetEigenvalueDecomposition();
                var eigenvalues = eigenDecomposition.RealEigenvalues;
                var eigenvectors = eigenDecomposition.RealEigenvectors;
                if (needEigenvaluesCheck)
                {
                    // The factor count is decided once, from the eigenvalues of the first pass, so
                    // the cost terms keep the same size for the whole search.
                    DetermineNumberOfFactors(eigenvalues);
                    needEigenvaluesCheck = false;
                }
                double cost = 0;
                switch (extractionMethod)
                {
                    case FactorExtractionMethod.MaximumLikelihood:
                        // Only the eigenvalues at index K and above go into the maximum likelihood
                        // discrepancy, and each term is ln(lambda) + 1/lambda - 1.
                        for (int i = K; i < P; i++)
                            cost += Math.Log(eigenvalues[i]) + 1 / eigenvalues[i] - 1;
                        break;
                    case FactorExtractionMethod.GeneralizedLeastSquares:
                        for (int i = K; i < P; i++)
                            cost += 0.5 * Elementary.Pow(eigenvalues[i] - 1, 2);
                        break;
                }

                Vector step = derivative;
                // If the cost did not go down, the last step is halved and retried from the saved
                // point. The decrement of k means a retry does not count as an iteration.
                if (cost >= uniquenessesCost)
                {
                    // Halve the previous step.
                    step = derivative.MultiplyInPlace(0.5);
                    k--;
                }
                else
                {
                    // Prepare to update uniquenesses
                    uniquenessesCost = cost;
                    // The current log-uniquenesses are saved, and every trial step is measured
                    // from this saved point.
                    uniquenessesSqrt.CopyTo(zerosVector);
                    derivative.SetToZero();

                    // Compute derivative of cost function with respect to the log uniquenesses.
                    switch (extractionMethod)
                    {
                        case FactorExtractionMethod.MaximumLikelihood:
                            for (int i = 0; i < P; i++)
                            {
                                double derivativeInner = 0;
                                for (int j = K; j < P; j++)
                                {
                                    double vecCoord = eigenvectors[i, j];
                                    derivativeInner += (1 - 1 / eigenvalues[j]) * vecCoord * vecCoord;
                                }
                                derivative[i] = derivativeInner;
                            }
                            break;
                        case FactorExtractionMethod.GeneralizedLeastSquares:
                            for (int i = 0; i < P; i++)
                            {
                                double derivativeInner = 0;
                                for (int j = K; j < P; j++)
                                {
                                    double vecCoord = eigenvectors[i, j];
                                    derivativeInner += eigenvalues[j] * (eigenvalues[j] - 1) * vecCoord * vecCoord;
                                }
                                derivative[i] = derivativeInner;
                            }
                            break;
                    }

                    bool choleskyFinished = false;
                    // The exact Hessian is not formed on the first iteration, which always falls
                    // back to the approximate one.
                    if (k != 0)
                    {
                        // Fill up the hessian
                        switch (extractionMethod)
                        {
                            case FactorExtractionMethod.MaximumLikelihood:
                                for (int i = 0; i < hessian.RowCount; i++)
                                    for (int j = i; j < hessian.ColumnCount; j++)
                                    {
                                        double elementFirstPart = 0;
                                        if (i == j) elementFirstPart = -derivative[i];
                                        for (int l = K; l < P; l++)
                                        {
                                            double dot = i == j ? 1 : 0;
                                            for (int m = 0; m < K; m++)
                                                dot += (eigenvalues[l] + eigenvalues[m] - 2) / (eigenvalues[l] - eigenvalues[m])
                                                    * eigenvectors[i, m]
                                                    * eigenvectors[j, m];
                                            elementFirstPart += eigenvectors[i, l]
                                                * eigenvectors[j, l]
                                                * dot;
                                        }

                                        hessian[i, j] = elementFirstPart;
                                        // If a diagonal entry is below 0.05, it is replaced with 1
                                        // and the rest of that row is skipped, so the matrix is
                                        // more likely to stay positive definite.
                                        if (i == j && elementFirstPart < 0.05)
                                        {
                                            hessian[i, i] = 1;
                                            break;
                                        }
                                    }
                                break;

                            case FactorExtractionMethod.GeneralizedLeastSquares:
                                for (int i = 0; i < hessian.RowCount; i++)
                                    for (int j = i; j < hessian.ColumnCount; j++)
                                    {
                                        double elementFirstPart = 0;
                                        if (i == j) elementFirstPart = derivative[i];
                                        double sum = 0;
                                        for (int l = K; l < P; l++)
                                        {
                                            sum += eigenvalues[l] * eigenvectors[i, l] * eigenvectors[j, l];
                                            double dot = 0;
                                            for (int m = 0; m < K; m++)
                                                dot += eigenvalues[m] / (eigenvalues[l] - eigenvalues[m])
                                                    * eigenvectors[i, m]
                                                    * eigenvectors[j, m];
                                            elementFirstPart += 2 * eigenvalues[l] * (eigenvalues[l] - 1)
                                                * eigenvectors[i, l]
                                                * eigenvectors[j, l]
                                                * dot;
                                        }

                                        hessian[i, j] = elementFirstPart + sum * sum;
                                    }
                                break;
                        }

                        var cholesky = hessian.GetCholeskyDecomposition();
                        choleskyFinished = cholesky.TryDecompose();
                        if (choleskyFinished)
                        {
                            // Find the uniqueness by the first iteration of the Newton
                            // method's derivative
                            step = cholesky.Solve(derivative, true);
                            // The Newton step is dropped in favour of the approximate Hessian when
                            // even its smallest component is larger than 0.1.
                            if (step.AbsoluteMin() > 0.1)
                                choleskyFinished = false;
                        }
                    }
                    if (!choleskyFinished)
                    {
                        // Find the approximate Hessian
                        {
                            for (int i = 0; i < hessian.RowCount; i++)
                                for (int j = i; j < hessian.ColumnCount; j++)
                                {
                                    double elementFirstPart = 0;
                                    for (int l = K; l < P; l++)
                                        elementFirstPart += eigenvectors[i, l] * eigenvectors[j, l];
                                    // The approximate Hessian uses the squared entries of the
                                    // projector onto the eigenvectors that are left out.
                                    hessian[i, j] = elementFirstPart * elementFirstPart;
                                }
                        }

                        // Find the uniqueness by the first iteration of the Newton
                        // method's derivative
                        step = hessian.Solve(derivative, true);
                    }
                }

                // Update the uniqueness vector
                zerosVector.CopyTo(uniquenessesSqrt).AddScaledInPlace(-0.5, step);

                imageMatrixInverseDiagSqrt = Vector.Exp(uniquenessesSqrt);

                if (step.AbsoluteMax() < factorExtractionTolerance) break;
            }

            // Compute the loadings.
            loadingsMatrix = Matrix.Create(P, K);
            for (int j = 0; j < K; j++)
            {
                Vector column = loadingsMatrix.GetColumn(j);
                eigenDecomposition.RealEigenvectors.GetColumn(j).CopyTo(column);
                // Each column is scaled by sqrt(1/lambda - 1), which needs eigenvalues below 1.
                // For lambda = 0.25 the scale is sqrt(3).
                column.MultiplyInPlace(Math.Sqrt(1 / eigenDecomposition.RealEigenvalues[j] - 1));
            }
            loadingsMatrix.ScaleRows(imageMatrixInverseDiagSqrt);

            // Get the communalities.
            communalities = 1 - Vector.Pow(imageMatrixInverseDiagSqrt, 2);
        }

        #endregion

        #region Unweighted Least Squares Factor Extraction Algorithm

        /// <summary>
        /// Determine the factors using the unweighted least squares method.
        /// </summary>
        private void UnweightedLeastSquares()
        {
            // Compute image covariance matrix: diag(R^-1)^-1 * R^-1 * diag(R^-1)^-1
            Matrix imageMatrix = correlationMatrix.GetCholeskyDecomposition().LowerTriangularFactor.GetInverse();
            imageMatrix = SymmetricMatrix.FromOuterProduct(imageMatrix);
            // Starting uniquenesses are the shrunk image variances, (1 - K/(2P)) / diag(R^-1).
            Vector imageMatrixInverseDiag = (1 - (double)K / (2 * P)) * Vector.Reciprocal(imageMatrix.GetDiagonal());
            initialCommonalities = 1 - imageMatrixInverseDiag.ToDenseVector();
            Vector imageMatrixInverseDiagSqrt = Vector.Sqrt(imageMatrixInverseDiag);

            Vector zerosVector = Vector.Create(P);
            DenseVector derivative = Vector.Create(P);
            SymmetricMatrix hessian = Matrix.CreateSymmetric(P);
            EigenvalueDecomposition eigenDecomposition = null;

            double uniquenessesCost = double.MaxValue;

            bool needEigenvaluesCheck = true;
            for (int k = 0; k < factorExtractionMaxIterations; k++)
            {
                // Get the 'adjusted' correlation matrix
                var corellation = (SymmetricMatrix)correlationMatrix.Clone();
                // Subtracting the uniquenesses from the diagonal of the cloned correlation matrix
                // gives the reduced matrix that is decomposed in the next step.
                var adjustedCorrelation = corellation.GetDiagonal().SubtractInPlace(imageMatrixInverseDiag);
                eigenDecomposition = corellation.GetEigenvalueDecomposition();
                var eigenvalues = eigenDecomposition.RealEigenvalues;
                var eigenvectors = eigenDecomposition.RealEigenvectors;
                if (needEigenvaluesCheck)
                {
                    DetermineNumberOfFactors(eigenvalues);
                    needEigenvaluesCheck = false;
                }

                double cost = 0;
                // Eigenvalues come in ascending order, so the first P-K belong to the factors that
                // are left out, and the cost is half their sum of squares.
                for (int i = 0; i < P - K; i++)
                    cost += 0.5 * Elementary.Pow(eigenvalues[i], 2);

                Vector step = derivative;
                if (cost >= uniquenessesCost)
                {
                    // Halve the previous step.
                    step = derivative.MultiplyInPlace(0.5);
                    k--;
                }
                else
                {
                    uniquenessesCost = cost;
                    imageMatrixInverseDiagSqrt.CopyTo(zerosVector);
                    derivative.SetToZero();

                    // Compute derivative of cost function with respect to uniquenesses
                    {
                        for (int i = 0; i < P; i++)
                        {
                            double derivativeInner = 0;
                            for (int j = 0; j < P - K; j++)
                                derivativeInner += eigenvalues[j] * eigenvectors[i, j] * eigenvectors[i, j];
                            // The derivative is taken with respect to the square root of each
                            // uniqueness, which brings in the factor -4*psi_i.
                            derivative[i] = -4 * imageMatrixInverseDiagSqrt[i] * derivativeInner;
                        }
                    }

                    bool choleskyFinished = false;
                    if (k != 0)
                    {
                        // Fill up the hessian
                        {
                            for (int i = 0; i < hessian.RowCount; i++)
                                for (int j = i; j < hessian.ColumnCount; j++)
                                {
                                    double elementFirstPart = 0;
                                    for (int l = 0; l < P - K; l++)
                                    {
                                        double dot = 0;
                                        for (int m = P - K; m < P; m++)
                                            dot += (eigenvalues[l] + eigenvalues[m]) / (eigenvalues[l] - eigenvalues[m])
                                                * eigenvectors[i, m]
                                                * eigenvectors[j, m];
                                        elementFirstPart += eigenvectors[i, l]
                                            * eigenvectors[j, l]
                                            * dot;
                                    }
                                    elementFirstPart *= imageMatrixInverseDiagSqrt[i] * imageMatrixInverseDiagSqrt[j];
                                    if (i == j)
                                    {
                                        for (int l = 0; l < P - K; l++)
                                            elementFirstPart += (imageMatrixInverseDiagSqrt[i] * imageMatrixInverseDiagSqrt[i] - eigenvalues[l] / 2) * eigenvectors[i, l] * eigenvectors[i, l];
                                    }

                                    hessian[i, j] = 4 * elementFirstPart;
                                }
                        }

                        var cholesky = hessian.GetCholeskyDecomposition();
                        choleskyFinished = cholesky.TryDecompose();
                        if (choleskyFinished)
                        {
                            // Find the uniqueness by the first iteration of the Newton
                            // method's derivative
                            step = cholesky.Solve(derivative, true);
                            if (step.AbsoluteMin() > 0.1)
                                choleskyFinished = false;
                        }
                    }
                    if (!choleskyFinished)
                    {
                        // Find the approximate Hessian
                        {
                            for (int i = 0; i < hessian.RowCount; i++)
                                for (int j = i; j < hessian.ColumnCount; j++)
                                {
                                    double elementFirstPart = 0;
                                    for (int l = 0; l < P - K; l++)
                                        elementFirstPart += eigenvectors[i, l] * eigenvectors[j, l];
                                    hessian[i, j] = 4 * imageMatrixInverseDiagSqrt[i] * imageMatrixInverseDiagSqrt[j] * elementFirstPart * elementFirstPart;
                                }
                        }

                        // Find the uniqueness by the first iteration of the Newton
                        // method's derivative
                        step = hessian.Solve(derivative, true);
                    }
                }

                // Update the uniqueness vector
                zerosVector.CopyTo(imageMatrixInverseDiagSqrt).AddScaledInPlace(-0.5, step);

                // The uniquenesses are kept as squares of the variable being optimised, so they
                // are never negative.
                imageMatrixInverseDiag = Vector.Pow(imageMatrixInverseDiagSqrt, 2);

                if (step.AbsoluteMax() < factorExtractionTolerance) break;
            }
            // Get the communalities.
            ComputeLoadings(eigenDecomposition);
            communalities = 1 - imageMatrixInverseDiag;
        }

        #endregion

        #region Alpha Factoring

        /// <summary>
        /// Performs alpha factoring.
        /// </summary>
        private void AlphaFactoring()
        {
            // Alpha factoring starts from the squared multiple correlations as communalities.
            initialCommonalities = (1 - Vector.Reciprocal(correlationMatrix.GetInverse().GetDiagonal()));
            Vector imageCommunalities = initialCommonalities.CopyTo(communalities);

            Vector sdevs = Vector.CreateConstant(P, 1.0);
            Matrix sdevsDiag = new DiagonalMatrix(sdevs);

            DetermineNumberOfFactors(correlationMatrix.GetEigenvalues());

            EigenvalueDecomposition eigenDecomposition = null;

            for (int k = 0; k < factorExtractionMaxIterations; k++)
            {
                Vector imageUniquenesses = Vector.Sqrt(communalities);

                // Compute the adjusted correlation matrix. From this a new adjusted correlation matrix will be
                // developed which is iteratively factored.
                var adjustedCorrelationMatrix = (SymmetricMatrix)correlationMatrix.Clone();
                adjustedCorrelationMatrix.GetDiagonal().SubtractInPlace(1.0);
                adjustedCorrelationMatrix.UnscaleRowsAndColumns(imageUniquenesses);
                Vector rowSsq = adjustedCorrelationMatrix.GetDiagonal().AddInPlace(1.0);
                eigenDecomposition = adjustedCorrelationMatrix.GetEigenvalueDecomposition();
                eigenvalues = eigenDecomposition.RealEigenvalues.AsDenseVector();
                var eigenvectors = eigenDecomposition.RealEigenvectors;

                double maxError = 0;

                for (int j = 0; j < P; j++)
                {
                    double inner = 0;
                    Vector row = eigenvectors.GetRow(j);
                    for (int l = P - K; l < P; l++)
                    {
                        double value = row[l];
                        inner += Math.Abs(eigenvalues[l]) * Elementary.Pow(value, 2);
                    }
                    // Compute the new communality.
                    var newLoading = communalities[j] * inner;
                    maxError = Math.Max(maxError, Math.Abs(communalities[j] - newLoading));
                    communalities[j] = newLoading;
                }

                if (maxError < factorExtractionTolerance) break;
            }

            ComputeLoadings(eigenDecomposition);
            // After extraction the loadings are scaled back by sqrt(h), since the extraction ran
            // on the rescaled matrix.
            loadingsMatrix.ScaleRows(Vector.Sqrt(communalities));
        }

        #endregion

        #region Image Factoring

        private void ImageFactoring()
        {
            // Compute image matrix cov(A), A = (R - diag(S^2))*inv(R)
            var image = correlationMatrix.GetInverse().GetDiagonal();
            // sdev is 1/sqrt(diag(R^-1)), the square root of each variable's image residual
            // variance.
            var sdev = Vector.Sqrt(Vector.Reciprocal(image));

            // Compute adjusted correlation matrix R_a = (R - I)(cov(A))
            var corellation = (SymmetricMatrix)correlationMatrix.Clone();
            var adjustedCorrelation = corellation.UnscaleRowsAndColumns(sdev);

            // Get eigenvalues/eigenvectors of adjusted correlation matrix
            var eigenDecomposition = corellation.GetEigenvalueDecomposition();
            var eigenvalues = eigenDecomposition.RealEigenvalues;
            var eigenvectors = eigenDecomposition.RealEigenvectors;
            DetermineNumberOfFactors(eigenvalues);

            // Compute factor loadings: lambda' = U * (U'U - I)C
            loadingsMatrix = Matrix.Create(P, K);
            for (int j = 0; j < K; j++)
            {
                Vector column = loadingsMatrix.GetColumn(j);
                // Copy jth eigenvector and scalar multiply with sqrt of eigenvalue
                double eigenvalue = eigenDecomposition.RealEigenvalues[P - j - 1];
                Vector sourceColumn = eigenDecomposition.RealEigenvectors.GetColumn(P - j - 1).CopyTo(column);
                // Image loadings are scaled by (lambda - 1)/sqrt(lambda). An eigenvalue of 4 gives
                // a scale of 1.5.
                Vector qj = column.MultiplyInPlace((eigenvalue - 1) / Math.Sqrt(eigenvalue));
            }
            Matrix newLoadings = loadingsMatrix.ScaleRows(sdev);

            // Compute communalities
            for (int i = 0; i < P; i++)
            {
                double communal = 0;
                for (int j = P - K; j < P; j++)
                    communal += Elementary.Pow((eigenvalues[j] - 1) * eigenvectors[i, j], 2) / (eigenvalues[j] * image[i]);
                communalities[i] = communal;
            }
            initialCommonalities = communalities;

        }

        #endregion

        #region Transform Factors

        /// <summary>
        /// Computes the factors based on the extraction method to be used.
        /// </summary>
        private void ComputeFactors()
        {
            unrotatedFactors = null;

            bool correlationCopy = false;
            // For principal components, principal axis and image factoring, the loadings are
            // rescaled after extraction.
            if (method == FactorMethod.Covariance)
            {
                switch (extractionMethod)
                {
                    case FactorExtractionMethod.PrincipalComponents:
                    case FactorExtractionMethod.IterativePrincipalAxis:
                    case FactorExtractionMethod.ImageFactoring:
                        correlationCopy = true;
                        break;
                    default:
                        var factorCorrelationMatrix = correlationMatrix.UnscaleRowsAndColumns(Vector.Sqrt(correlationMatrix.GetDiagonal()));
                        break;
                }
            }

            // Pick the extraction method to use:
            switch (extractionMethod)
            {
                case FactorExtractionMethod.PrincipalComponents:
                    PrincipalComponentFactors();
                    break;

                case FactorExtractionMethod.IterativePrincipalAxis:
                    IterativePrincipalAxis();
                    break;

                case FactorExtractionMethod.UnweightedLeastSquares:
                    UnweightedLeastSquares();
                    break;

                case FactorExtractionMethod.GeneralizedLeastSquares:
                case FactorExtractionMethod.MaximumLikelihood:
                    WeightedLeastSquares();
                    break;

                case FactorExtractionMethod.AlphaFactoring:
                    AlphaFactoring();
                    break;

                case FactorExtractionMethod.ImageFactoring:
                    ImageFactoring();
                    break;

                default: throw new ArgumentOutOfRangeException("ExtractionMethod");
            }

            if (correlationCopy)
            {
                var values = correlationMatrix.GetDiagonal();
                var sqrtValues = Vector.Sqrt(values);
                var newInitialCommonalities = communalities.ElementwiseDivideInPlace(values);
                // Loadings are divided by the standard deviations from the covariance diagonal,
                // which puts them on the correlation scale.
                loadingsMatrix.UnscaleRows(sqrtValues);
            }

            // Update the signs:
            AdjustFactorSigns(loadingsMatrix, null);
        }

        private void AdjustFactorSigns(Matrix m, Matrix transformation)
        {
            // Flip the sign of any factor whose positive entries don't sum to at least
            // as much as the sum of the magnitudes of the negative entries.
            int j = 0;
            foreach (Vector column in m.Columns)
            {
                // A column is flipped when its entries sum to below zero. The matching
                // transformation column is flipped with it, so pattern = loadings * transformation
                // still holds.
                if (column.Sum() < 0)
                {
                    column.MultiplyInPlace(-1);
                    if (!ReferenceEquals(transformation, null))
                        transformation.Columns[j].MultiplyInPlace(-1);
                }
                j++;
            }
        }

        #endregion

        #region Rotations

        /// <summary>
        /// Performs orthogonal rotation using the specified algorithm.
        /// </summary>
        /// <param name="rotation">A <see cref="FactorRotationMethod" /> value.</param>
        void OrthogonalRotation(FactorRotationMethod rotation)
        {
            var uniqueness = Vector.Sqrt(communalities);
            // Rows are divided by the square root of the communalities (Kaiser normalization) and
            // multiplied back after the rotation.
            var matr = patternMatrix.Clone().UnscaleRows(uniqueness);
            factorTransformationMatrix = DenseMatrix.GetIdentity(K);

            double newCost = double.MaxValue;

            for (int k = 0; k < rotationMaxIterations; k++)
            {
                double temp = newCost;
                newCost = 0;
                for (int j = 0; j < K; j++)
                {
                    double sumSquares = 0;
                    double sumQuads = 0;
                    for (int i = 0; i < P; i++)
                    {
                        double arg = matr[i, j];
                        sumSquares += arg * arg;
                        sumQuads = sumQuads + arg * arg * arg * arg;
                    }
                    // Each factor adds P*sum(a^4) - (sum a^2)^2, and the total is divided by P^2
                    // to give the varimax criterion.
                    newCost += P * sumQuads - sumSquares * sumSquares;
                }
                newCost /= P * P;
                if (Math.Abs(newCost - temp) < rotationTolerance)
                    break;

                // gamma = 1, 0, 0.5 * k/p, r(k-1)/(p+k-2) for Varimax, QU, EQ, PA resp.
                double gamma = 1;
                double k_over_p = gamma / P;
                switch (rotation)
                {
                    case FactorRotationMethod.Varimax:
                        k_over_p = 1.0 / P;
                        break;
                    case FactorRotationMethod.Equamax:
                        k_over_p = 0.5 * K / P;
                        break;
                    case FactorRotationMethod.Quartimax:
                        k_over_p = 0;
                        break;
                    case FactorRotationMethod.Parsimax:
                        // Parsimax is handled here, but IsOrthogonalRotation and OrthogonalOblique
                        // do not list it.
                        k_over_p = (K - 1.0) / (K + P - 2);
                        break;
                }
                for (int i = 0; i < K; i++)
                {
                    var vlas = matr.GetColumn(i) as DenseVector;
                    var vlabda = factorTransformationMatrix.GetColumn(i) as DenseVector;
                    for (int j = i + 1; j < K; j++)
                    {
                        var vjas = matr.GetColumn(j) as DenseVector;
                        var vjabda = factorTransformationMatrix.GetColumn(j) as DenseVector;

                        double MA = 0d;
                        double MB = 0d;
                        double L = 0d;
                        double A = 0d;
                        double B = 0d;

                        // Compute the linear transformation needed to rotate two factors i and j.
                        for (int r = 0; r < P; r++)
                        {
                            double aki = vlas[r];
                            double akj = vjas[r];

                            double a2 = aki * aki - akj * akj;
                            double ab = 2 * aki * akj;
                            MB += a2;
                            MA = MA + ab;
                            A = A + a2 * a2 - ab * ab;
                            B = B + 2 * (a2 * ab);
                        }

                        double numerator = B - 2 * k_over_p * MB * MA;
                        double denominator = A - k_over_p * (MB * MB - MA * MA);

                        // For each pair of factors the planar angle is a quarter of atan2 of the
                        // criterion terms.
                        L = 0.25 * Math.Atan2(numerator, denominator);

                        double cosL = Math.Cos(L);
                        double sinL = Math.Sin(L);

                        //Rotate the factors
                        Extreme.Mathematics.CoreImplementations.LinearAlgebra.Rotate(vlas.Length, vlas.Storage, vjas.Storage, cosL, sinL);
                        Extreme.Mathematics.CoreImplementations.LinearAlgebra.Rotate(vlabda.Length, vlabda.Storage, vjabda.Storage, cosL, sinL);
                    }
                }
            }

            // Normalize the rotated pattern matrix.
            matr.CopyTo(patternMatrix).ScaleRows(uniqueness);
            this.AdjustFactorSigns(patternMatrix, factorTransformationMatrix);
        }

        /// <summary>
        /// Performs orthogonal and oblique rotations using the specified algorithm.
        /// </summary>
        void OrthogonalOblique()
        {
            rotatedFactors = null;
            switch (rotationMethod)
            {
                case FactorRotationMethod.None:
                    patternMatrix = loadingsMatrix;
                    // With an orthogonal solution the structure matrix is the same object as the
                    // pattern matrix, and the factor correlation matrix is the identity.
                    structureMatrix = patternMatrix;
                    factorCorrelationMatrix = Matrix.CreateSymmetric(K);
                    factorCorrelationMatrix.GetDiagonal().SetValue(1.0);
                    break;

                case FactorRotationMethod.Varimax:
                case FactorRotationMethod.Equamax:
                case FactorRotationMethod.Quartimax:
                    patternMatrix = loadingsMatrix.ToDenseMatrix();
                    OrthogonalRotation(rotationMethod);
                    structureMatrix = patternMatrix;
                    factorCorrelationMatrix = Matrix.CreateSymmetric(K);
                    factorCorrelationMatrix.GetDiagonal().SetValue(1.0);
                    break;

                case FactorRotationMethod.Promax:
                    patternMatrix = loadingsMatrix.ToDenseMatrix();
                    // Start with a varimax rotation.
                    OrthogonalRotation(FactorRotationMethod.Varimax);

                    // Create the power matrix.
                    Matrix powerMatrix = Matrix.Create(patternMatrix.RowCount, patternMatrix.ColumnCount);
                    for (int i = 0; i < powerMatrix.RowCount; i++)
                    {
                        Vector rowK = patternMatrix.GetRow(i);
                        double rowNorm = rowK.Norm();
                        for (int j = 0; j < powerMatrix.ColumnCount; j++)
                            powerMatrix[i, j] = Math.Pow(Math.Abs(rowK[j]) / rowNorm, promaxPower + 1)
                                                * rowNorm / rowK[j];
                    }

                    // Compute the target matrix: S = P(PTP)^-1*v
                    Matrix factorSimilarity = SymmetricMatrix.FromOuterProduct(patternMatrix, MatrixOperationSide.Left)
                                                .Solve(patternMatrix.Transpose() * powerMatrix);
                    Vector dInvertedDiag = Vector.Sqrt(SymmetricMatrix.FromOuterProduct(factorSimilarity, MatrixOperationSide.Left)
                                                    .GetInverse().GetDiagonal());
                    // Columns are scaled so the implied factor correlation matrix has a diagonal
                    // of one.
                    Matrix scaledSimilarity = factorSimilarity.ScaleColumns(dInvertedDiag);

                    // Calculate the new factor correlation matrix R_f = (D-1*S' ) * (S*D-1).
                    var choleskyCorrelation = SymmetricMatrix.FromOuterProduct(SymmetricMatrix.FromOuterProduct(scaledSimilarity, MatrixOperationSide.Left)
                                                .GetCholeskyDecomposition().LowerTriangularFactor.GetInverse());
                    var correlationScale = Vector.Reciprocal(Vector.Sqrt(choleskyCorrelation.GetDiagonal()));
                    factorCorrelationMatrix = choleskyCorrelation.ScaleRowsAndColumns(correlationScale);

                    // Rescale the rotated pattern matrix so it has columns of length 1 as well.
                    patternMatrix = (patternMatrix * scaledSimilarity).UnscaleColumns(correlationScale);

                    // Rescale the factor transformation matrix.
                    factorTransformationMatrix = (factorTransformationMatrix * scaledSimilarity).UnscaleColumns(correlationScale);

                    // Adjust the signs, if needed.
                    AdjustFactorSigns(patternMatrix, factorTransformationMatrix);

                    // Calculate the structure matrix.
                    structureMatrix = patternMatrix * (Matrix)factorCorrelationMatrix;
                    break;

                default: throw new NotImplementedException();
            }
        }

        #endregion

        #region Compute Variance

        /// <summary>
        /// Computes the variance explained by each factor, sorts the factors by decreasing
        /// variance and computes the reproduced correlation matrix.
        /// </summary>
        private void ComputeVariance()
        {
            // Compute the variance explained by each factor.
            variances = structureMatrix.ApplyToColumns(column => Vector.DotProduct(column, column));

            // Sort the factors in order of decreasing variance.
            int count = K;
            bool swapped;
            do
            {
                // Bubble sort on the factor variances, largest first. Every swap is repeated on
                // the pattern and transformation matrices, so their columns stay matched with the
                // variances. The structure matrix is swapped only for an oblique rotation, because
                // for the other rotations it is the same object as the pattern matrix and a second
                // swap would undo the first.
                swapped = false;
                for (int j = 1; j < count; j++)
                {
                    if (variances[j - 1] < variances[j])
                    {
                        double temp = variances[j - 1];
                        variances[j - 1] = variances[j];
                        variances[j] = temp;
                        patternMatrix.SwapColumns(j - 1, j);
                        if (IsObliqueRotation)
                            structureMatrix.SwapColumns(j - 1, j);
                        factorTransformationMatrix.SwapColumns(j - 1, j);
                        swapped = true;
                    }
                }
                // After each pass the smallest remaining value has reached the end, so the next
                // pass can stop one column earlier.
                count--;
            } while (swapped);

            // Each variance is divided by the sum of all eigenvalues, not only the retained ones.
            // For a correlation matrix with P = 4 that sum is 4, so a variance of 2.0 gives a
            // proportion of 0.5.
            varianceProportions = variances / eigenvalues.Sum();

            if (IsOrthogonalRotation)
            {
                // With uncorrelated factors the reproduced matrix is the pattern matrix times its
                // transpose, L*L'.
                reproducedCorrelationMatrix = SymmetricMatrix.FromOuterProduct(patternMatrix, MatrixOperationSide.Right);
                cumulativeVarianceProportions = Vector.Create(K);
                cumulativeVarianceProportions[0] = varianceProportions[0];
                for (int j = 1; j < K; j++)
                    cumulativeVarianceProportions[j] = cumulativeVarianceProportions[j - 1] + varianceProportions[j];
            }
            else
            {
                // For oblique factors the reproduced matrix is S*P', the structure matrix times
                // the transposed pattern matrix. Only its upper triangle is taken to form the
                // symmetric result.
                reproducedCorrelationMatrix = SymmetricMatrix.Extract((DenseMatrix)(structureMatrix * patternMatrix.Transpose()),
                    P, 0, 0, MatrixTriangle.Upper, true);
                // With correlated factors the variances overlap, so a running total has no meaning
                // and each entry is NaN.
                cumulativeVarianceProportions = Vector.CreateConstant(K, double.NaN).AsDenseVector();
            }
        }

        #endregion

        #region Factor Scores

        /// <summary>
        /// Computes the factor score coefficients using the chosen factor score method.
        /// </summary>
        private void ComputeFactorScoreCoefficients()
        {
            Vector uniqueness;
            switch (scoreMethod)
            {
                case FactorScoreMethod.None:
                    break;

                case FactorScoreMethod.Regression:
                    if (extractionMethod == FactorExtractionMethod.PrincipalComponents)
                    {
                        if (rotationMethod == FactorRotationMethod.None)
                        {
                            Vector values = correlationMatrix.GetEigenvalues().GetSubvector(P - 1, P - K, -1);
                            // Without a rotation, principal component weights are the loadings
                            // divided by the eigenvalues.
                            factorScoreCoefficientMatrix = patternMatrix.Clone().UnscaleColumns(values);
                        }
                        else
                            factorScoreCoefficientMatrix = SymmetricMatrix.FromOuterProduct(patternMatrix)
                                .SolveTranspose(patternMatrix.Transpose()).Transpose();
                    }
                    else
                        factorScoreCoefficientMatrix = correlationMatrix.Solve(structureMatrix);
                    break;

                case FactorScoreMethod.Bartlett:
                    uniqueness = Uniqueness;
                    // The Bartlett weights are (L' U^-1 L)^-1 L' U^-1 with U = 1 - h, so a
                    // communality equal to 1 divides by zero.
                    Matrix weightedProduct = patternMatrix.Transpose() * patternMatrix.Clone().UnscaleRows(uniqueness);
                    factorScoreCoefficientMatrix = weightedProduct.Solve(patternMatrix.Transpose()).UnscaleColumns(uniqueness).Transpose();
                    break;

                case FactorScoreMethod.AndersonRubin:
                    // Anderson-Rubin scores are produced only for an orthogonal rotation, and an
                    // oblique rotation throws here.
                    if (IsObliqueRotation)
                        throw new InvalidOperationException("Anderson-Rubin factor scores are only available with orthogonal factor rotations.");
                    uniqueness = Uniqueness;
                    SymmetricMatrix product = SymmetricMatrix.FromOuterProduct(patternMatrix.Clone().UnscaleRows(uniqueness),
                        (Matrix)correlationMatrix, MatrixOperationSide.Left);
                    EigenvalueDecomposition decomposition = product.GetEigenvalueDecomposition();
                    Vector scale = Vector.Sqrt(decomposition.RealEigenvalues);
                    factorScoreCoefficientMatrix = decomposition.RealEigenvectors * patternMatrix.Transpose();
                    factorScoreCoefficientMatrix.UnscaleRows(scale);
                    factorScoreCoefficientMatrix = decomposition.RealEigenvectors.Transpose() * factorScoreCoefficientMatrix;
                    factorScoreCoefficientMatrix = factorScoreCoefficientMatrix.UnscaleColumns(uniqueness).Transpose();
                    break;
            }
        }

        #endregion

        #region Compute and Assign Results

        /// <summary>
        /// Computes the model.
        /// </summary>
        protected override void ComputeModel()
        {
            // A factor count of zero means none was chosen, so the count is switched to the
            // eigenvalue threshold rule before anything is computed. This changes the
            // FactorCountMethod property for later runs as well.
            if (K == 0)
                countMethod = FactorCountMethod.Automatic;

            // Prepare the data structures for analysis.
            PrepareAnalysis();

            // Compute the factors, using the chosen extraction method.
            ComputeFactors();

            // Perform the rotation.
            OrthogonalOblique();

            // Compute variances and sort the factors.
            ComputeVariance();

            // Compute the factor weights.
            ComputeFactorScoreCoefficients();
        }

        #endregion

    }
}
