using System.Reflection;

namespace Extreme.Mathematics.SignalProcessing
{
    /// <summary>
    /// Provides the Fourier transforms implemented in C#.
    /// </summary>
    public sealed class ManagedFftProvider : FftProvider
    {
        /// <inheritdoc/>
        public override string Name
        {
            get { return "Managed implementation"; }
        }

        /// <inheritdoc/>
        public override ProcessorArchitecture Platform
        {
            get { return ProcessorArchitecture.MSIL; }
        }

        /// <inheritdoc/>
        public override Fft Create1DRealFft(int length)
        {
            return new ManagedFft(FftDomain.Real, length);
        }

        /// <inheritdoc/>
        public override Fft Create1DComplexFft(int length)
        {
            return new ManagedFft(FftDomain.Complex, length);
        }

        /// <inheritdoc/>
        public override Fft2D Create2DRealFft(int rowCount, int columnCount)
        {
            return new ManagedFft2D(this, FftDomain.Real, rowCount, columnCount);
        }

        /// <inheritdoc/>
        public override Fft2D Create2DComplexFft(int rowCount, int columnCount)
        {
            return new ManagedFft2D(this, FftDomain.Complex, rowCount, columnCount);
        }
    }
}
