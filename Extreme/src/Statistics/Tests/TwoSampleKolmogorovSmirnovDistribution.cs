namespace Extreme.Statistics.TestArtifacts
{
    /// <summary>
    /// The limiting distribution of the two-sample Kolmogorov-Smirnov statistic for samples of
    /// sizes n and m: the one-sample limit with the effective size n m / (n + m).
    /// </summary>
    internal sealed class TwoSampleKolmogorovSmirnovDistribution : KolmogorovSmirnovLimitDistribution
    {
        public TwoSampleKolmogorovSmirnovDistribution(int n, int m)
            : base(n, m)
        { }
    }
}
