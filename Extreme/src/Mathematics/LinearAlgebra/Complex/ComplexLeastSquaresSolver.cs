namespace Extreme.Mathematics.LinearAlgebra.Complex
{
    using System;

    /// <summary>
    /// Computes the least-squares solution of a system of linear equations.
    /// </summary>
    /// <remarks>
    /// <para>
    /// Solves a least-squares equation <i>Ax = b</i>, definied by the matrix <i>A</i>
    /// and the right-hand side <i>b</i>. The least-squares solution <i>x</i> is that
    /// vector that minimizes the residual error, <img src="images/residuals1.png"/>,
    /// i.e. that minimizes <i>r</i><sup>T</sup><i>r</i>. If the matrix
    /// <i>A</i> has full rank, <i>x</i> is also the unique solution that minimizes
    /// <img src="images/residuals2.png"/>.
    /// </para>
    /// <para>To find the least squares solution, the constructor has to be called and a number
    /// of properties have to be set:
    /// </para>
    /// <list type="definition">
    /// <item>
    /// <term><see cref="SolutionMethod"/></term>
    /// <description>The method used to compute the solution. Default is <see cref="LeastSquaresSolutionMethod.QRDecomposition"/>. If the matrix
    /// has a large number of columns but is not very rank-deficient, the default method will be faster
    /// than the alternatives. Otherwise, or if accuracy is paramount, use <see cref="LeastSquaresSolutionMethod.SingularValueDecomposition"/>.
    /// </description>
    /// </item>
    /// </list>
    /// <note type="caution">
    /// The objects returned by <see cref="Solve"/>, <see cref="GetResiduals"/>, and <see cref="GetPredictions"/>
    /// are owned by the calling object. However, they will be altered
    /// each time <see cref="Solve"/> or <see cref="GetResiduals"/> is called on the same
    /// object. If you wish to keep the results of a call to these methods, use the <see cref="Vector.CopyTo(Vector)" />
    /// method to store the results of one call before making another.
    /// </note></remarks>
    public sealed class ComplexLeastSquaresSolver
    {
        #region Fields

        /// <summary>
        /// The solution, predictions and residuals below are computed lazily on first request and
        /// then cached for the lifetime of the solver.
        /// </summary>
        ComplexMatrix observations;
        ComplexDenseVector solution;
        private ComplexVector predictions;
        private ComplexVector residuals;
        private ComplexVector outcomes;
        /// <summary>
        /// Holds -1 until a residual sum has been computed.
        /// </summary>
        private double residualSumSquared;
        private LeastSquaresSolutionMethod solutionMethod;
        
        #endregion
        #region Constructors

        /// <summary>
        /// Initializes a new instance of the <see cref="ComplexLeastSquaresSolver"/> class.
        /// </summary>
        /// <param name="observations">
        /// The matrix of observations.
        /// </param>
        /// <param name="outcomes">
        /// The vector of dependent outcomes.
        /// </param>
        public ComplexLeastSquaresSolver(ComplexDenseMatrix observations, ComplexVector outcomes)
        {
            // The matrix and vector are kept by reference. Changing them after a result has been
            // cached does not refresh that result.
            this.observations = observations;
            this.outcomes = outcomes;
            residualSumSquared = -1;
            solutionMethod = LeastSquaresSolutionMethod.QRDecomposition;
        }

        #endregion
        #region Methods

        void FindLeastSquaresSolution()
        {
            // The solution is computed at most once. Changing SolutionMethod afterwards has no
            // effect on a solution that is already cached.
            if (solution != null) return;

            switch (solutionMethod)
            {
                case LeastSquaresSolutionMethod.NormalEquations:
                    // Normal equations: A^H·A·x = A^H·b, with A^H·A built as a Hermitian rank
                    // update. The Cholesky step needs A^H·A to be positive definite, which
                    // requires full column rank.
                    var normalMatrix = ComplexHermitianMatrix.FromOuterProduct(observations);
                    var bTimesA = ComplexMatrix.Multiply(outcomes, observations);
                    // Overwriting is acceptable because normalMatrix is a temporary used only
                    // here.
                    var chol = normalMatrix.GetCholeskyDecomposition(true);
                    solution = chol.Solve(bTimesA, true);
                    break;

                case LeastSquaresSolutionMethod.QRDecomposition:
                    var decomp = observations.GetQRDecomposition();

                    // First, we find the least squares solution for the "triangular" part.
                    var qtb = outcomes.ToDenseVector();
                    var c = decomp.OrthogonalFactor.Solve(qtb, true);

                    // Then, we use backsubstitution to find the final solution.
                    solution = qtb.GetSubvector(0, observations.ColumnCount - 1).ToDenseVector();
                    residualSumSquared = qtb.GetSubvector(observations.ColumnCount, qtb.Length - 1).NormSquared();
                    var solVect = decomp.UpperTriangularFactor.Solve(solution, true);
                    break;

                case LeastSquaresSolutionMethod.SingularValueDecomposition:
                    // All factors are requested, because both the left and the right singular
                    // vectors are needed below.
                    var svd = observations.GetSingularValueDecomposition(SingularValueDecompositionFactors.All, false);
                    solution = ComplexVector.Create(observations.ColumnCount);

                    var u = svd.LeftSingularVectors;
                    var v = svd.RightSingularVectors;
                    var s = svd.SingularValues;
                    // Each term adds (u_i·b / s_i)·v_i. Only the first Rank() singular values are
                    // used, so terms with a zero singular value never cause a division.
                    for (var i = 0; i < svd.Rank(); i++)
                    {
                        solution.Add(u.GetColumn(i).DotProduct(outcomes) / s.GetValue(i), v.GetColumn(i));
                    }
                    break;
            }
        }

        #endregion
        #region Properties

        /// <summary>
        /// Gets or sets a value indicating which method to use to obtain the least squares solution.
        /// </summary>
        /// <value>
        /// The default is <see cref="LeastSquaresSolutionMethod.QRDecomposition"/>.
        /// </value>
        /// <remarks>
        /// The least squares solution method is used when the <see cref="Solve"/> method
        /// is called to obtain the least squares solution.
        /// </remarks>
        public LeastSquaresSolutionMethod SolutionMethod
        {
            get
            {
                return solutionMethod;
            }
            set
            {
                solutionMethod = value;
            }
        }

        #endregion

        #region Methods

        /// <summary>
        /// Computes the least squares solution of the system and returns it.
        /// </summary>
        /// <returns>
        /// The least squares solution.
        /// </returns>
        public ComplexVector Solve()
        {
            // Computes the solution on first use; later calls return the same cached vector.
            FindLeastSquaresSolution();
            return solution;
        }

        #endregion

        #region Properties

        /// <summary>
        /// Gets the least squares solution to the system.
        /// </summary>
        /// <value>
        /// A <see cref="Vector"/> containing the least squares solution.
        /// </value>
        public ComplexVector Solution
        {
            get 
            {
                return Solve();
            }
        }
        
        /// <summary>
        /// Returns the residuals of the least-squares fit.
        /// </summary>
        /// <returns>
        /// A <see cref="Vector"/> containing the residuals.
        /// </returns>
        public ComplexVector GetResiduals()
        {

            // The residuals b - A·x are cached after the first call. They depend on predictions,
            // which in turn depend on the cached solution.
            if (null == residuals)
                residuals = outcomes - GetPredictions();
            return residuals;
        }

        /// <summary>
        /// Returns the residuals of the least-squares fit.
        /// </summary>
        /// <returns>
        /// A <see cref="Vector"/> containing the residuals.
        /// </returns>
        [Obsolete("Use the GetResiduals method instead.")]
        public ComplexVector GetResidues()
        {
            if (null == residuals)
                residuals = outcomes - GetPredictions();
            return residuals;
        }
        
        /// <summary>
        /// Returns the prediction of the model for the values of the independent variables.
        /// </summary>
        /// <returns>
        /// A <see cref="Vector"/> containing the predicted values.
        /// </returns>
        public ComplexVector GetPredictions()
        {
            // The predictions A·x are computed once, after making sure a solution exists.
            if (null == predictions)
            {
                FindLeastSquaresSolution();
                predictions = observations * solution;
            }
            return predictions;
        }
        
        /// <summary>
        /// Gets the residual sum of squares.
        /// </summary>
        /// <returns>
        /// The residual sum of squares.
        /// </returns>
        public double GetResidualSumOfSquares()
        {
            // A value of 0 or less counts as not yet computed. This covers the -1 sentinel, and an
            // exactly zero residual is simply recomputed on each call.
            if (residualSumSquared <= 0)
                residualSumSquared = GetResiduals().NormSquared();
            return residualSumSquared;
        }
    
        #endregion
    }
}
