namespace Extreme.Mathematics
{
    /// <summary>
    /// Tells where an iterative algorithm stands: not run, running, or how it ended.
    /// </summary>
    public enum AlgorithmStatus
    {
        /// <summary>The algorithm has not been run, or ended without a result.</summary>
        NoResult,
        /// <summary>The algorithm is running.</summary>
        Busy,
        /// <summary>The algorithm ended within the tolerance.</summary>
        Converged,
        /// <summary>The algorithm used up its iterations.</summary>
        IterationLimitExceeded,
        /// <summary>The algorithm used up its function evaluations.</summary>
        EvaluationLimitExceeded,
        /// <summary>Round-off kept the algorithm from reaching the tolerance.</summary>
        RoundOffError,
        /// <summary>The function gave values the algorithm cannot work with.</summary>
        BadFunction,
        /// <summary>The algorithm diverged.</summary>
        Divergent
    }

    /// <summary>
    /// Tells how the error of an iterative algorithm is compared with its tolerance.
    /// </summary>
    public enum ConvergenceCriterion
    {
        /// <summary>The error is within the absolute tolerance.</summary>
        WithinAbsoluteTolerance,
        /// <summary>The error is within the relative tolerance times the size of the value.</summary>
        WithinRelativeTolerance,
        /// <summary>The error is within either tolerance.</summary>
        WithinAnyTolerance,
        /// <summary>The algorithm runs its maximum number of iterations.</summary>
        NumberOfIterations
    }
}

namespace Extreme.Mathematics.Algorithms
{
    /// <summary>
    /// The norm that measures a vector of errors.
    /// </summary>
    public enum VectorConvergenceNorm
    {
        /// <summary>The Euclidean (two-) norm.</summary>
        EuclidianNorm,
        /// <summary>The largest absolute component.</summary>
        Maximum,
        /// <summary>The sum of the absolute components.</summary>
        SumOfAbsoluteValues
    }

    /// <summary>
    /// Tells whether a vector test compares norms or component-wise ratios.
    /// </summary>
    public enum VectorConvergenceErrorMeasure
    {
        /// <summary>The norm of the error vector against the norm of the value vector.</summary>
        Norm,
        /// <summary>Each error component against its own value component.</summary>
        Componentwise
    }
}
