namespace Extreme.Statistics.Multivariate
{
    // ReSharper disable InconsistentNaming

    /// <summary>
    /// Specifies scaling methods used in multivariate analyses.
    /// </summary>
    public enum ScalingMethod
    {
        /// <summary>
        /// No scaling. Each variable is used as is.
        /// </summary>
        None,
        /// <summary>
        /// Each variable is scaled to have unit variance.
        /// </summary>
        UnitVariance,
        /// <summary>
        /// Each variable is scaled by its vector norm (also known as Euclidean norm, L2 norm).
        /// </summary>
        VectorNorm,
        /// <summary>
        /// Scaling by the square root of standard deviation (Pareto scaling).
        /// </summary>
        Pareto,
        /// <summary>
        /// Scaling by the range of the variable.
        /// </summary>
        Range,
        /// <summary>
        /// <para>For each variable, the means are subtracted and the result is normalized by
        /// the mean.</para> 
        /// <para>One-level scaling is also known as mean-centering and variance scaling.</para>
        /// </summary>
        Level
    }

    /// <summary>
    /// Specifies the method of factor extraction.
    /// </summary>
    public enum FactorExtractionMethod
    {
        /// <summary>
        /// Uses the analysis of variance.
        /// </summary>
        PrincipalComponents,
        /// <summary>
        /// Combines principal components with a calculation of prior communalities.
        /// </summary>
        IterativePrincipalAxis,
        /// <summary>
        /// Attempts to minimize the squares of the differences of the correlation matrices
        /// between the observed and reproduced correlation matrices.
        /// </summary>
        UnweightedLeastSquares,
        /// <summary>
        /// Performs unweighted least squares on the transformed correlation matrix.
        /// </summary>
        GeneralizedLeastSquares,
        /// <summary>
        /// Does an iterative calculation that generates factor loadings that maximize the
        /// likelihood of the sample correlation matrix.
        /// </summary>
        MaximumLikelihood,
        /// <summary>
        /// Maximizes the correlations of factors with the corresponding population factors.
        /// </summary>
        AlphaFactoring,
        /// <summary>
        /// Uses image theory to estimate the unique correlation components, which are then removed 
        /// from the sample variance-covariance matrix.
        /// </summary>
        ImageFactoring
    }

    /// <summary>
    /// Specifies the factor method.
    /// </summary>
    public enum FactorMethod
    {
        /// <summary>
        /// Uses a correlation matrix.
        /// </summary>
        Correlation,
        /// <summary>
        /// Uses a variance-covariance matrix.
        /// </summary>
        Covariance
    }

    /// <summary>
    /// Specifies the type of rotation performed.
    /// </summary>
    public enum FactorRotationMethod
    {
        /// <summary>
        /// No rotation method is specified.
        /// </summary>
        None,
        /// <summary>
        /// Variance is maximized over unit length linear combinations of factors.
        /// </summary>
        Varimax,
        /// <summary>
        /// Balances simplicity of factors (by maximizing the variance over unit
        /// length linear combinations of factors) with simplicity of variables (by maximizing the
        /// variance over unit length linear combinations of variables).
        /// </summary>
        Equamax,
        /// <summary>
        /// Variable complexity is maximized over unit length linear combinations of variables.
        /// </summary>
        Quartimax,
        /// <summary>
        /// Computes a rotation that minimizes factor complexity by minimizing parsimony.
        /// </summary>
        Parsimax,
        /// <summary>
        /// Performs an oblique transformation.
        /// </summary>
        Promax
    }

    /// <summary>
    /// Specifies the factor scoring method.
    /// </summary>
    public enum FactorScoreMethod
    {
        /// <summary>
        /// No factor scores are computed.
        /// </summary>
        None,
        /// <summary>
        /// Scoring coefficients are computed using the idea that factors are
        /// standardized linear combinations of variables. Scoring coefficients
        /// are computed by a multiple regression of the factors on the variables.
        /// </summary>
        Regression,
        /// <summary>
        /// Scoring coefficients are derived that return scores whose expected
        /// values are equal to the factors.
        /// </summary>
        Bartlett,
        /// <summary>
        /// Similar to Bartlett's method method. Specifically designed to produce
        /// scores that are orthogonal.
        /// </summary>
        AndersonRubin
    }

    /// <summary>
    /// Specifies how to determine the number of factors to extract.
    /// </summary>
    public enum FactorCountMethod
    {
        /// <summary>
        /// The number of factors is set to a fixed value.
        /// </summary>
        Fixed,
        /// <summary>
        /// The number of factors is computed as a tradeoff between
        /// an increasing number of factors and the fit.
        /// </summary>
        Automatic,
        /// <summary>
        /// The number of factors is computed as a tradeoff between an increasing
        /// number of factors and the fit, using the mean value rather than the
        /// median value for determining changes.
        /// </summary>
        AutomaticRelativeToMean,
        /// <summary>
        /// All factors are extracted.
        /// </summary>
        All
    }

    /// <summary>
    /// Selects how the initial cluster centers are chosen.
    /// </summary>
    public enum KMeansInitializationMethod
    {
        /// <summary>
        /// KMeansPlusPlus has value 0, so it is the zero-initialized default.
        /// </summary>
        KMeansPlusPlus,
        RandomCenters,
        /// <summary>
        /// Forgy is an alias with the same value as RandomCenters, so it does not shift the values
        /// of later members.
        /// </summary>
        Forgy = RandomCenters,
        /// <summary>
        /// RandomAssignments has value 2 because the Forgy alias takes no new slot.
        /// </summary>
        RandomAssignments
    }

    /// <summary>
    /// Describes methods for cluster analysis.
    /// </summary>
    public enum LinkageMethod
    {
        /// <summary>
        /// The single linkage method.
        /// </summary>
        Single,
        /// <summary>
        /// The complete linkage method.
        /// </summary>
        Complete,
        /// <summary>
        /// The average linkage method.
        /// </summary>
        Average,
        /// <summary>
        /// Ward's minimum variance method.
        /// </summary>
        Ward,
        /// <summary>
        /// The weighted pair-group centroid average method.
        /// </summary>
        Median,
        /// <summary>
        /// The equal-weighted pair-group centroid average method.
        /// </summary>
        McQuitty,
        /// <summary>
        /// The unweighted pair-group centroid average method.
        /// </summary>
        Centroid,
    }
}
