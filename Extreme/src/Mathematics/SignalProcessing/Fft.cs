using Extreme.Collections;

namespace Extreme.Mathematics.SignalProcessing
{
    /// <summary>
    /// Represents a one-dimensional fast Fourier transform of double-precision data, as created by
    /// an <see cref="FftProvider"/>.
    /// </summary>
    public abstract class Fft : FftBase<double>
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="Fft"/> class.
        /// </summary>
        /// <param name="domain">The domain (real or complex) of the input data.</param>
        /// <param name="length">The length of the data to analyze.</param>
        protected Fft(FftDomain domain, int length)
            : base(domain, length) { }

        /// <summary>
        /// Executes a forward Fourier transform of real data.
        /// </summary>
        public abstract void ForwardTransform(ArraySlice<double> input, ArraySlice<DoubleComplex> output);

        /// <summary>
        /// Executes a forward Fourier transform of complex data.
        /// </summary>
        public abstract void ForwardTransform(ArraySlice<DoubleComplex> input, ArraySlice<DoubleComplex> output);

        /// <summary>
        /// Executes a forward Fourier transform, overwriting the input data.
        /// </summary>
        public abstract void ForwardTransformInPlace(ArraySlice<DoubleComplex> input);

        /// <summary>
        /// Executes a backward Fourier transform with real output.
        /// </summary>
        public abstract void BackwardTransform(ArraySlice<DoubleComplex> input, ArraySlice<double> output);

        /// <summary>
        /// Executes a backward Fourier transform with complex output.
        /// </summary>
        public abstract void BackwardTransform(ArraySlice<DoubleComplex> input, ArraySlice<DoubleComplex> output);

        /// <summary>
        /// Executes a backward Fourier transform, overwriting the input data.
        /// </summary>
        public abstract void BackwardTransformInPlace(ArraySlice<DoubleComplex> input);
    }
}
