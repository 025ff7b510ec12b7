namespace Extreme.Mathematics.SignalProcessing
{
    /// <summary>
    /// Determines the type of the FFT domain.
    /// </summary>
    public enum FftDomain
    {
        /// <summary>
        /// The FFT is real to complex.
        /// </summary>
        Real,
        
        /// <summary>
        /// The FFT is complex to complex.
        /// </summary>
        Complex
    }

    /// <summary>
    /// Specifies the return format of the real FFT.
    /// </summary>
    public enum RealFftFormat
    {
        /// <summary>
        /// Return the one-sided FFT result of a real transform.
        /// </summary>
        OneSided = 1,

        /// <summary>
        /// Return the one-sided FFT result of a real transform, without reordering.
        /// </summary>
        OneSidedRaw = 2,

        /// <summary>
        /// Return the two-sided FFT result of a real transform.
        /// </summary>
        TwoSided = 0
    }

    /// <summary>
    /// Selects how window samples are computed: Periodic for spectral analysis, Symmetric for
    /// filter design.
    /// </summary>
    public enum WindowSampling
    {
        /// <summary>
        /// Compute the window for a periodic extension. This is the 
        /// preferred option for spectral analysis.
        /// </summary>
        Periodic,

        /// <summary>
        /// Compute symmetric window. Suited for filter design.
        /// </summary>
        Symmetric
    }
}
