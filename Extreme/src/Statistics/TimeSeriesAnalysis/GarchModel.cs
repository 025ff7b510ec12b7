/*
 * Fits a conditional-variance model to one numeric series by maximum likelihood and projects that
 * variance forward. ComputeModel pads the series with max(p, q) pre-sample values and finds start
 * values. When p > 0 they come from an ARMA fit of the squared demeaned series, otherwise from a
 * least-squares regression on lagged squares. It then hands a normal or Student t
 * objective/gradient pair to a bounded nonlinear program. Those methods share the output,
 * sigmaSquared, e2 and derivatives arrays, which exist only during a fit. The solved vector then
 * feeds the Parameters collection, information criteria, an outer-product covariance matrix and
 * Forecast.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Extreme.Mathematics;
using Extreme.Mathematics.Optimization;
using Extreme.Mathematics.LinearAlgebra;
using M = Extreme.Mathematics;
using Extreme.Collections;
using Extreme.Statistics.Distributions;

namespace Extreme.Statistics.TimeSeriesAnalysis
{
    /// <summary>
    /// Represents a GARCH (Generalized Auto-Regressive Conditionally Heteroscedastic) model.
    /// </summary>
    public class GarchModel : TimeSeriesModel
    {
        private const double MaxDegreesOfFreedom = 200.0;
        /// <summary>
        /// Square root of double machine epsilon; 1 minus this value is the upper bound of the
        /// coefficient-sum constraint, so the sum stays strictly below one and ω / (1 - sum) in
        /// Forecast stays finite.
        /// </summary>
        private const double SqrtEpsilon = 1.4901161193847656e-08;

        /// <summary>
        /// Initializes a new instance of the GarchModel class.
        /// </summary>
        /// <param name="variable">The variable that contains the output sequence of the process.</param>
        /// <param name="q">The value of Q.</param>
        public GarchModel(NumericalVariable variable, int q)
            : this(variable, 0, q)
        { }

        /// <summary>
        /// Initializes a new instance of the GarchModel class.
        /// </summary>
        /// <param name="variable">The variable that contains the output sequence of the process.</param>
        /// <param name="p">The ARCH order of the model.</param>
        /// <param name="q">The GARCH order of the model.</param>
        public GarchModel(NumericalVariable variable, int p, int q)
            : base(variable)
        {
            if (p < 0)
                throw new ArgumentOutOfRangeException(nameof(p));
            if (q < 0)
                throw new ArgumentOutOfRangeException(nameof(q));
            // In the code, q counts the lagged squared-output terms and p the lagged variance
            // terms; a model with variance lags but no squared-output lags is rejected here.
            if (p > 0 && q == 0)
                throw new ArgumentException("q must be greater than zero if p is greater than zero.");

            this.p = p;
            this.q = q;
        }

        private int p, q;
        /// <summary>
        /// Gets or sets the degree of the ARCH polynomial.
        /// </summary>
        /// <value>The degree of the ARCH polynomial.</value>
        /// <remarks>The <b>P</b> property must be greater
        /// than or equal to zero.</remarks>
        /// <seealso cref="Q"/>
        public int P
        {
            get { return p; }
            set
            {
                if (value < 0)
                    throw new ArgumentOutOfRangeException(nameof(value));
                p = value;
                // Calls ResetComputation because the layout of the parameter vector, 1 + q + p
                // entries, depends on both orders.
                ResetComputation();
            }
        }

        /// <summary>
        /// Gets or sets the degree of the GARCH polynomial.
        /// </summary>
        /// <value>The degree of the GARCH polynomial.</value>
        /// <remarks>The <b>Q</b> property must be greater
        /// than or equal to zero.</remarks>
        /// <seealso cref="P"/>
        public int Q
        {
            get { return q; }
            set
            {
                if (value < 0)
                    throw new ArgumentOutOfRangeException(nameof(value));
                q = value;
                ResetComputation();
            }
        }

        /// <summary>
        /// Fixed degrees of freedom read by the Student t objective and gradient when ν is not
        /// estimated; ComputeModel does not update this field.
        /// </summary>
        private double nu = 10.0;
        private GarchInnovationDistribution innovationDistribution = GarchInnovationDistribution.Normal;
        /// <summary>
        /// Gets or sets the values of the error distribution.
        /// </summary>
        /// <value>A member of the <see cref="GarchInnovationDistribution"/>
        /// enumeration specifying the statistical distribution of the error term.</value>
        public GarchInnovationDistribution InnovationDistribution
        {
            get { return innovationDistribution; }
            set { innovationDistribution = value; }
        }

        /// <summary>
        /// Gets or sets the degrees of freedom of the Student t distribution that describes the
        /// error term.
        /// </summary>
        /// <value>The number of degrees of freedom.</value>
        public double StudentTDegreesOfFreedom { get { return nu; } set { nu = value; } }

        /// <summary>
        /// Length of the padded series: the data length plus max(p, q) pre-sample slots. dimension
        /// is 1 + p + q, the count of variance-equation coefficients without ν.
        /// </summary>
        private int length;
        int dimension;

        /// <summary>
        /// Negative Gaussian log-likelihood. arc[0] is the constant, arc[1..q] weight squared
        /// lagged outputs and arc[q+1..q+p] weight lagged variances. Each σ²_t is written to
        /// sigmaSquared, so later steps of the same pass read variances from the current arc.
        /// Summing starts at t = max(p, q), so every lag lands on a pre-sample slot or an earlier
        /// step.
        /// </summary>
        private double NormalObjective(Vector arc)
        {
            int d = Math.Max(p, q);
            double logL = 0;
            for (int t = d; t < length; t++)
            {
                double s = arc[0];
                for (int j = 1; j <= q; j++)
                    s += arc[j] * M.Elementary.Pow(output[t - j], 2);
                for (int j = 1; j <= p; j++)
                    s += arc[q + j] * sigmaSquared[t - j];
                logL += Math.Log(s);
                logL += M.Elementary.Pow(output[t], 2) / s;
                sigmaSquared[t] = s;
            }

            // Adds ½·n·ln 2π for the n = length - d summed terms, giving ½Σ(ln 2π + ln σ²_t +
            // y²_t/σ²_t); ComputeModel negates the optimum to get the log-likelihood.
            return 0.5 * (this.length - d) * Constants.Ln2Pi + 0.5 * logL;
        }
        /// <summary>
        /// Recomputes σ²_t itself, so it does not depend on a prior objective call, then applies
        /// the chain rule. e is ∂ℓ_t/∂σ²_t and derivatives[t, k] holds ∂σ²_t/∂θ_k, built from
        /// earlier rows. The loop must run in increasing t because each row reads the rows of the
        /// previous p steps.
        /// </summary>
        private Vector NormalGradient(Vector arc, Vector gradient)
        {
            gradient.SetToZero();
            int d = Math.Max(p, q);
            int index = d;
            while (index < length)
            {
                double s = arc[0];
                for (int j = 1; j <= q; j++)
                    s += arc[j] * M.Elementary.Pow(output[index - j], 2);
                for (int j = 1; j <= p; j++)
                    s += arc[q + j] * sigmaSquared[index - j];
                sigmaSquared[index] = s;

                // e = ½(1 - y²/σ²)/σ², the derivative of ½(ln σ² + y²/σ²); kept in e2 for the
                // covariance matrix after the fit.
                double e = 0.5 * (1.0 - M.Elementary.Pow(output[index], 2) / s) / s;
                e2[index] = e;
                double g = 1.0;

                // ∂σ²_t/∂constant is 1 plus each variance weight times the same derivative that
                // many steps back; pre-sample rows get 1 in column 0 from ComputeModel.
                for (int j = 1; j <= p; j++)
                    g += arc[q + j] * derivatives[index - j, 0];
                derivatives[index, 0] = g;
                gradient[0] += e * g;
                for (int j = 1; j <= q; j++)
                {
                    // Direct term for a squared-output weight is the squared output at that lag.
                    g = M.Elementary.Pow(output[index - j], 2);
                    for (int k = 1; k <= p; k++)
                        g += arc[q + k] * derivatives[index - k, j];
                    derivatives[index, j] = g;
                    gradient[j] += e * g;
                }

                for (int j = 1; j <= p; j++)
                {
                    // Direct term for a variance weight is the variance at that lag, plus the
                    // recursive part through earlier variances.
                    g = sigmaSquared[index - j];
                    for (int k = 1; k <= p; k++)
                        g += arc[q + k] * derivatives[index - k, q + j];
                    derivatives[index, q + j] = g;
                    gradient[q + j] += e * g;
                }

                index++;
            }

            return gradient;
        }

        /// <summary>
        /// Negative log-likelihood for Student t innovations scaled to unit variance, which is why
        /// y²/(σ²(ν - 2)) appears. ν comes from arc[1 + p + q] when estimated, otherwise from the
        /// field.
        /// </summary>
        private double StudentTObjective(Vector arc)
        {
            int d = Math.Max(p, q);

            // Upper bound 200 on nu because of possible overflow
            int index = 1 + p + q;
            double nu = this.nu;
            if (computeStudentTDegreesOfFreedom) nu = arc[index];
            double logL = 0;
            for (int t = d; t < length; t++)
            {
                double s = arc[0];
                for (int j = 1; j <= q; j++)
                    s += arc[j] * M.Elementary.Pow(output[t - j], 2);
                for (int j = 1; j <= p; j++)
                    s += arc[q + j] * sigmaSquared[t - j];
                // From ν = 200 up, each term falls back to the Gaussian form used by the normal
                // objective.
                if (nu < 200)
                {
                    logL += Math.Log(s)
                        + (nu + 1)
                        * M.Elementary.Log1PlusX(M.Elementary.Pow(output[t], 2) / (s * (nu - 2)));
                }
                else
                {
                    logL += Math.Log(s) + M.Elementary.Pow(output[t], 2) / s;
                }

                sigmaSquared[t] = s;
            }

            double result = 0.5 * logL;
            if (nu < 200)
            {
                // Subtracts n times the log of the t density's normalizing constant, lnΓ((ν+1)/2)
                // - lnΓ(ν/2) - ½ln(π(ν - 2)), for the n = length - d summed terms.
                result -= (length - d) * (M.Special.LogGamma((nu + 1) / 2)
                    - M.Special.LogGamma(nu / 2) - 0.5 * Math.Log(Constants.Pi * (nu - 2)));
            }
            else
                result += 0.5 * (length - d) * Constants.Ln2Pi;
            return result;
        }
        /// <summary>
        /// Same variance recursion and chain rule as NormalGradient, with a Student t weight e;
        /// when ν is estimated it also accumulates the partial derivative with respect to ν into
        /// gradient[dimension].
        /// </summary>
        private Vector StudentTGradient(Vector arc, Vector gradient)
        {
            gradient.SetToZero();
            double nu = this.nu;
            double sum = 0;
            if (computeStudentTDegreesOfFreedom) nu = arc[dimension];
            int maxPQ = Math.Max(p, q);
            int t = maxPQ;
            while (t < length)
            {
                double sigma2 = arc[0];
                for (int j = 1; j <= q; j++)
                    sigma2 += arc[j] * M.Elementary.Pow(output[t - j], 2);
                for (int j = 1; j <= p; j++)
                    sigma2 += arc[q + j] * sigmaSquared[t - j];
                sigmaSquared[t] = sigma2;

                double dz = M.Elementary.Pow(output[t], 2) / (sigma2 * (nu - 2));
                // Per-observation part of ∂/∂ν of (ν+1)ln(1+dz): ln(1+dz) plus (ν+1)·∂ln(1+dz)/∂ν,
                // using ∂dz/∂ν = -dz/(ν - 2); the factor ½ is applied after the loop.
                if (computeStudentTDegreesOfFreedom) sum += M.Elementary.Log1PlusX(dz) - (nu + 1) * M.Elementary.Pow(output[t], 2) 
                    / sigma2 / ((1 + dz) * (nu - 2) * (nu - 2));
                double e;
                if (nu < 200)
                {
                    // e = ½(1 - (ν+1)dz/(1+dz))/σ², the derivative of ½(ln σ² + (ν+1)ln(1+dz))
                    // with respect to σ².
                    e = 0.5 * (1.0 - (nu + 1) * dz / (1 + dz)) / sigma2;
                }
                else
                {
                    e = 0.5 * (1.0 - M.Elementary.Pow(output[t], 2) / sigma2) / sigma2;
                }
                e2[t] = e;
                double d = 1.0;

                for (int j = 1; j <= p; j++)
                    d += arc[q + j] * derivatives[t - j, 0];
                gradient[0] += e * d;
                derivatives[t, 0] = d;

                for (int k = 1; k <= q; k++)
                {
                    d = M.Elementary.Pow(output[t - k], 2);
                    for (int j = 1; j <= p; j++)
                        d += arc[q + j] * derivatives[t - j, k];
                    gradient[k] += e * d;
                    derivatives[t, k] = d;
                }

                for (int k = 1; k <= p; k++)
                {
                    d = sigmaSquared[t - k];
                    for (int j = 1; j <= p; j++)
                        d += arc[q + j] * derivatives[t - j, q + k];
                    gradient[q + k] += e * d;
                    derivatives[t, q + k] = d;
                }

                t++;
            }

            if (computeStudentTDegreesOfFreedom)
            {
                // Adds the derivative of the normalizing term, -n·½(ψ((ν+1)/2) - ψ(ν/2) - 1/(ν -
                // 2)), with n = length - maxPQ, and halves the per-observation sum.
                gradient[dimension] = 0.5 * (sum - (length - maxPQ) * (
                    M.Special.Digamma((nu + 1) / 2)
                    - M.Special.Digamma(nu / 2) - 1 / (nu - 2)));
            }

            return gradient;
        }

        private double logLikelihood;
        public override double GetLogLikelihood()
        {
            if (!Computed)
                throw Model.CreateNotComputedException();

            return logLikelihood;
        }

        public override double GetAkaikeInformationCriterion()
        {
            if (!Computed)
                throw Model.CreateNotComputedException();

            // k = 1 + p + q coefficients, plus one when ν is estimated; AIC = 2(k - ln L). For p =
            // q = 1, normal innovations and ln L = -500: k = 3 and AIC = 1006.
            return 2 * (1 + p + q + (computeStudentTDegreesOfFreedom ? 1 : 0) - GetLogLikelihood());
        }

        public override double GetBayesianInformationCriterion()
        {
            if (!Computed)
                throw Model.CreateNotComputedException();

            // BIC uses the same k as the AIC, multiplied by the log of the padded length set in
            // ComputeModel.
            return (1 + p + q + (computeStudentTDegreesOfFreedom ? 1 : 0)) * Math.Log(length) - 2 * GetLogLikelihood();
        }

        ContinuousDistribution distribution = NormalDistribution.Standard;

        public ContinuousDistribution Distribution 
        { 
            get { return distribution; }
        }

        /// <summary>
        /// Set in ComputeModel, true only for the StudentT case, where ν is an extra optimization
        /// variable at index dimension; read by the objectives, gradients, criteria and Forecast.
        /// </summary>
        private bool computeStudentTDegreesOfFreedom = false;

        protected override void ComputeModel()
        {
            // Detrend
            DenseVector y = this.DependentVariable.ToVector();
            // Mean of squares of the raw data, no mean removed; seeds the pre-sample variances,
            // and its square root seeds the pre-sample outputs.
            double startValue = y.NormSquared() / y.Length;
            double startResidual = Math.Sqrt(startValue);

            // Form data for regression
            DenseVector x = y.ToDenseVector();
            // Turns x into squared deviations from the mean, (y - ȳ)², used only to find start
            // values.
            x.SubtractInPlace(Stats.Mean((Vector)y)).ElementwiseMultiplyInPlace(x);
            DenseVector arc;
            DenseVector mac;
            double c;

            // Get initial values by fitting an AR model
            if (p > 0)
            {
                double variance;
                // With lagged variances present, fits an ARMA-type model to the squared deviations
                // with orders max(p, q) and p; c becomes the start constant, floored at 1e-6.
                ArimaModel.EstimateParameters(
                    Math.Max(p, q),
                    p,
                    x,
                    TimeSeriesFunctions.AutocorrelationFunction(x, p + Math.Max(p, q)),
                    out arc, out mac, out c, out variance);
                c = Math.Max(c, 1E-6);
            }
            else
            {
                // Pure squared-output case: least-squares regression of x_t on a constant and
                // x_{t-1}..x_{t-q}. Column i of a holds x shifted back by i, so row r pairs b[r] =
                // x[q + r] with its q lags.
                Matrix a = Matrix.Create(x.Length - q, 1 + q);
                a.GetColumn(0).SetValue(1);
                for (int i = 1; i <= q; i++)
                    x.GetSubvector(q - i, a.RowCount - 1 + (q - i)).CopyTo(a.GetColumn(i));

                Vector b = x.GetSubvector(q, x.Length - 1);

                Vector startValues = new LeastSquaresSolver(a, b).Solve();
                // A second pass rescales the rows of a by the fitted values s, replaces b by b/s -
                // 1 and adds that solution to the first estimate.
                Vector s = a * startValues;
                a.UnscaleRows(s);
                Vector v = b.ElementwiseDivideInPlace(s).SubtractInPlace(1);
                Vector w = startValues.AddInPlace(new LeastSquaresSolver(a, b).Solve());

                // Negative coefficients are clipped to zero before use as start values.
                startValues = Vector.Max(0, startValues);

                c = Math.Max(startValues[0], 1E-6);
                arc = startValues.AsDenseVector();
                // Zeroes the constant slot so the sum covers only lag weights. If they add to 1 or
                // more they are scaled to sum to 0.95; 0.6 and 0.7 become about 0.438 and 0.512.
                arc[0] = 0;

                double sum = arc.Sum();
                if (sum >= 1)
                {
                    Vector n = arc.MultiplyInPlace(0.95 / sum);
                }

                // Negates the lag weights and puts 1 in slot 0, so the -arc mapping into
                // startGuess restores positive weights. mac stays null and is read only when p >
                // 0.
                Vector o = arc.MultiplyInPlace(-1);
                arc[0] = 1;
                mac = null;
            }

            int maxPQ = Math.Max(p, q);
            dimension = 1 + p + q;

            // Allocate space for optimization & other things
            length = DependentVariable.Length + maxPQ;
            // Pre-sample slots hold the root mean square and are followed by the data, so index t
            // - j never drops below zero for t ≥ max(p, q).
            output = new Array1D<double>(length);
            for (int i = 0; i < maxPQ; i++)
                output[i] = startResidual;
            DependentVariable.CopyTo(output.Values, maxPQ);
            sigmaSquared = new Array1D<double>(length);
            e2 = new Array1D<double>(length);
            derivatives = new Array2D<double>(length, dimension);
            // Pre-sample variances are the mean square, and their derivative with respect to the
            // constant is set to 1.
            for (int i = 0; i < maxPQ; i++)
            {
                sigmaSquared[i] = startValue;
                derivatives[i, 0] = 1.0;
            }

            // Set up the optimization program
            NonlinearProgram program = null;
            switch (innovationDistribution)
            {
                case GarchInnovationDistribution.Normal:
                    program = new NonlinearProgram(dimension);
                    program.ObjectiveFunction = NormalObjective;
                    program.ObjectiveGradient = NormalGradient;
                    computeStudentTDegreesOfFreedom = false;
                    break;
                case GarchInnovationDistribution.StudentT:
                    // One extra variable, ν, at index dimension, bounded from just above 2 up to
                    // 200.
                    program = new NonlinearProgram(dimension + 1);
                    program.ObjectiveFunction = StudentTObjective;
                    program.ObjectiveGradient = StudentTGradient;
                    // Keeps ν above 2, since the t objective divides by ν - 2 and takes ln(π(ν -
                    // 2)).
                    program.Variables[dimension].LowerBound = 2 + 1.0 / (1 << 26); //  2^{-26}
                    program.Variables[dimension].UpperBound = 200;
                    computeStudentTDegreesOfFreedom = true;
                    break;
                case GarchInnovationDistribution.StudentTWithFixedDegreesOfFreedom:
                    // Same t objective and gradient, but ν is read from the field and is not a
                    // variable.
                    program = new NonlinearProgram(dimension);
                    program.ObjectiveFunction = StudentTObjective;
                    program.ObjectiveGradient = StudentTGradient;
                    computeStudentTDegreesOfFreedom = false;
                    break;
                default:
                    throw new InvalidOperationException("The specified innovation distribution is invalid.");
            }

            int st = computeStudentTDegreesOfFreedom ? 1 : 0;
            DenseVector startGuess = Vector.Create(dimension + st);
            startGuess[0] = c;
            // Squared-output weights start as the negated sum of the AR coefficient and, when i +
            // 1 < p, the MA coefficient at that lag; variance weights start as the MA
            // coefficients.
            for (int i = 0; i < q; i++)
                startGuess[i + 1] = -(arc[i + 1] + ((i + 1 < p) ? mac[i + 1] : 0));
            for (int i = 0; i < p; i++)
                startGuess[i + q + 1] = mac[i + 1];

            // Safeguard against negative values
            if (startGuess.Min() < 0)
            {
                // Any negative start value replaces the whole guess: constant at 5% of the sample
                // variance, first squared-output weight 0.05, first variance weight 0.9.
                startGuess.SetToZero();
                startGuess[1] = 0.05;
                startGuess[1 + q] = 0.9;
                startGuess[0] = Stats.PopulationVariance((Vector)y) * 0.05;
            }

            if (computeStudentTDegreesOfFreedom)
                startGuess[dimension] = 10;

            for (int i = 0; i < dimension; i++)
            {
                // Every variance-equation coefficient, the constant included, is bounded to [0,
                // 1].
                program.Variables[i].LowerBound = 0;
                program.Variables[i].UpperBound = 1;
            }

            // Coefficient 1 for indices 1..dimension-1 and 0 for the constant and ν, so the
            // constraint keeps the sum of lag weights within [0, 1 - SqrtEpsilon].
            Vector coef = Vector.Create(program.Variables.Count, new Func<int, double>(SumConstraintCoefficient));
            LinearConstraint constraint = program.AddLinearConstraint("Sum", coef, 0, 1.0 - SqrtEpsilon);
            program.InitialGuess = startGuess;
            parameterVector = program.Solve();
            // Both objectives return negative log-likelihoods, so the minimum is negated.
            logLikelihood = -program.OptimalValue;

            var blas = CoreImplementations.LinearAlgebra;

            // Form the variance-covariance matrix
            for (int i = maxPQ; i < length; i++)
                blas.MultiplyInPlace(dimension, e2[i], derivatives.Row(i));
            // After each row of derivatives is scaled by e2[t], it is the gradient of observation
            // t's term. The rank update sums their outer products, Σ g_t g_tᵀ, into the upper
            // triangle. ν has no column here.
            varianceCovariance = Matrix.CreateSymmetric(dimension);
            blas.SymmetricRankUpdate(MatrixTriangle.Upper, TransposeOperation.Transpose,
                dimension, length - maxPQ, 1, derivatives.From(maxPQ, 0),
                1, varianceCovariance.Storage);
            Matrix inverse = varianceCovariance.GetInverse(true);

            // Compute standard errors
            Vector sd = (Vector.Sqrt(varianceCovariance.GetDiagonal()));

            // Create Parameter objects
            for (int i = 0; i < dimension; i++)
            {
                // α0 names the constant, α1..αq the squared-output weights and β1..βp the variance
                // weights. Only indices below dimension get a Parameter, so an estimated ν stays
                // only in parameterVector.
                string name = i <= q ? "α" + i : "β" + (i - q);
                Parameters.Add(new Parameter(
                    name, null, parameterVector[i], sd[i],
                    NormalDistribution.Standard));
            }

            // Create the array parameter objects.
            archParameters = new ParameterCollection(this);
            // ArchParameters collects the squared-output weights and GarchParameters the variance
            // weights, as the same Parameter objects held in Parameters.
            for (int i = 1; i <= q; i++)
                archParameters.Add(Parameters[i]);
            garchParameters = new ParameterCollection(this);
            for (int i = 1; i <= p; i++)
                garchParameters.Add(Parameters[q + i]);

            // Clear the arrays that are no longer needed
            sigmaSquared = Collections.Array1D<double>.Empty;
            derivatives = Collections.Array2D<double>.Empty;
            e2 = Collections.Array1D<double>.Empty;
        }

        private ParameterCollection garchParameters;
        /// <summary>
        /// Gets the GARCH parameters.
        /// </summary>
        public ParameterCollection GarchParameters
        {
            get
            {
                if (!Computed)
                    throw Model.CreateNotComputedException();
                return garchParameters;
            }
        }

        private ParameterCollection archParameters;
        /// <summary>
        /// Gets the ARCH parameters.
        /// </summary>
        public ParameterCollection ArchParameters
        {
            get
            {
                if (!Computed)
                    throw Model.CreateNotComputedException();
                return archParameters;
            }
        }

        /// <summary>
        /// Gets the constant parameter of the Arch polynomial.
        /// </summary>
        public Parameter Constant
        {
            get
            {
                if (!Computed)
                    throw Model.CreateNotComputedException();
                return Parameters[0];
            }
        }

        private SymmetricMatrix varianceCovariance;
        /// <summary>
        /// Returns the variance-covariance matrix for the estimated parameters.
        /// </summary>
        /// <returns>The variance-covariance matrix for the parameters.</returns>
        /// <exception cref="InvalidOperationException">
        /// The <see cref="Model"/> has not been fitted to data yet.
        /// </exception>
        public SymmetricMatrix GetVarianceCovarianceMatrix()
        {
            if (!Computed)
                throw Model.CreateNotComputedException();
            return varianceCovariance;
        }

        /// <summary>
        /// Passes no pre-sample data, so Forecast starts from the unconditional variance.
        /// </summary>
        public override Vector Forecast(int steps)
        {
            return Forecast(steps, null, null);
        }

        /// <summary>
        /// Projects the process a number of steps into the future.
        /// </summary>
        /// <param name="steps">The number of steps to project the process into the future.</param>
        /// <param name="responses">The observed values that precede the response.</param>
        /// <param name="variances">The observed variances of the responses.</param>
        /// <returns>A vector of the projected variances.</returns>
        public Vector Forecast(int steps, Vector responses, Vector variances)
        {
            if (!Computed)
                throw Model.CreateNotComputedException();

            // Fills max(p, q) pre-sample slots in residuals (squared outputs) and forecast
            // (variances), then runs the variance recursion forward steps times.
            int max = Math.Max(p, q);
            int count = max + steps;
            Vector residuals = Vector.Create(count);
            Vector forecast = Vector.Create(count);

            if (responses == null)
            {
                // Without responses, pre-sample outputs are the square root of the unconditional
                // variance ω/(1 - Σ lag weights), with ν taken out of the sum when estimated. For
                // ω = 0.1, α1 = 0.1, β1 = 0.8 this is √1 = 1.
                double c = Math.Sqrt(parameterVector[0] / (1 - (parameterVector.Sum() - parameterVector[0]
                    - (computeStudentTDegreesOfFreedom ? parameterVector[dimension] : 0))));
                for (int j = 1; j <= q; j++)
                    residuals[max - j] = c;
            }
            else
            {
                // Only the last q responses serve as lagged outputs; fewer than q throws.
                if (responses.Length < q)
                    throw new InsufficientDataException("The number of pre-sample " +
                        "responses is less than q.", q, responses.Length);
                for (int j = 1; j <= q; j++)
                    residuals[max - j] = responses[responses.Length - j];
            }
            if (variances == null)
            {
                if (responses == null)
                {
                    double var = parameterVector[0] / (1 - (parameterVector.Sum() - parameterVector[0]
                        - (computeStudentTDegreesOfFreedom ? parameterVector[dimension] : 0)));
                    for (int i = 0; i < max; i++)
                        forecast[i] = var;
                }
                else
                {
                    // With responses but no variances, variances are filtered through the
                    // responses with the fitted coefficients, seeded by their mean square. The
                    // last max(p, q) filtered values become the pre-sample variances; for max = 1
                    // and 100 responses, forecast[0] = f[100].
                    Vector x = Vector.Create(max + responses.Length);
                    Vector f = Vector.Create(max + responses.Length);

                    Vector temp = responses.CopyTo(x, max);

                    double v = responses.NormSquared() / responses.Length;
                    for (int i = 0; i < max; i++)
                    {
                        x[i] = Math.Sqrt(v);
                        f[i] = v;
                    }
                    for (int t = max; t < max + responses.Length; t++)
                    {
                        double s = parameterVector[0];
                        for (int j = 1; j <= q; j++)
                            s += parameterVector[j] * M.Elementary.Pow(x[t - j], 2);
                        for (int j = 1; j <= p; j++)
                            s += parameterVector[q + j] * f[t - j];
                        f[t] = s;
                    }
                    for (int i = 0; i < max; i++)
                        forecast[i] = f[responses.Length + i];
                }
            }
            else
            {
                if (variances.Length < p)
                    throw new InsufficientDataException("The number of pre-sample " +
                        "variances is less than p.", p, variances.Length);

                // Slots below max - p are never read by the recursion, which looks back only p
                // steps.
                for (int i = 0; i < max - p; i++)
                    forecast[i] = 1.0;
                for (int j = 1; j <= p; j++)
                    forecast[max - j] = variances[variances.Length - j];
            }

            // Pre-sample values are squared here so the recursion can read residuals as squared
            // outputs.
            for (int i = 0; i < max; i++)
                residuals[i] = residuals[i] * residuals[i];

            // Past the data, the expected squared output equals the forecast variance, so each
            // step stores s in both arrays. With ω = 0.1, α1 = 0.1, β1 = 0.8, last response 2 and
            // last variance 1.5: step 1 = 0.1 + 0.4 + 1.2 = 1.7, step 2 = 0.1 + 0.17 + 1.36 =
            // 1.63.
            for (int t = max; t < count; t++)
            {
                double s = parameterVector[0];
                for (int j = 1; j <= q; j++)
                    s += parameterVector[j] * residuals[t - j];
                for (int j = 1; j <= p; j++)
                    s += parameterVector[j + q] * forecast[t - j];
                forecast[t] = s;
                residuals[t] = s;
            }

            // Drops the pre-sample slots, leaving steps values.
            return forecast.GetSubvector(max, forecast.Length - 1);
        }

        /// <summary>
        /// output is the padded series, read by the objectives. sigmaSquared holds σ²_t from the
        /// latest objective or gradient pass. e2 holds ∂ℓ_t/∂σ²_t from the latest gradient pass.
        /// derivatives holds ∂σ²_t/∂θ, one column per coefficient.
        /// </summary>
        Array1D<double> output;
        Array1D<double> sigmaSquared;
        Array1D<double> e2;
        Array2D<double> derivatives;
        /// <summary>
        /// Optimizer solution laid out as constant, q squared-output weights, p variance weights,
        /// then ν when estimated.
        /// </summary>
        Vector parameterVector;

        private double SumConstraintCoefficient(int index) { return (index > 0 && index < dimension) ? 1 : 0; }
    }
}
