using System;

using Extreme.Collections;
using Extreme.Mathematics;

namespace Extreme.Mathematics.SignalProcessing
{
    /// <summary>
    /// Implements a fully managed one-dimensional FFT.
    /// </summary>
    /// <remarks>
    /// Lengths that are powers of two use a radix-2 algorithm; other lengths use Bluestein's
    /// method (see <see cref="ManagedFftPlan"/>). A real transform writes, and its inverse
    /// reads, only the coefficients 0 through length/2.
    /// </remarks>
    public sealed class ManagedFft : Fft
    {
        #region Fields
        /// <summary>
        /// The tables of the transform, created in Commit.
        /// </summary>
        ManagedFftPlan plan;
        #endregion

        #region Construction
        internal ManagedFft(FftDomain domain, int length)
            : base(domain, length)
        {
        }
        #endregion

        #region Commit
        /// <summary>
        /// Carries out the actual setup of the FFT object.
        /// </summary>
        protected override void Commit()
        {
            if (Committed)
                return;
            base.Commit();
            plan = new ManagedFftPlan(GetLength(0));
        }
        #endregion

        #region Transform methods
        /// <summary>
        /// Executes a forward Fourier transform of real data.
        /// </summary>
        public override void ForwardTransform(ArraySlice<double> input, ArraySlice<DoubleComplex> output)
        {
            if (Domain != FftDomain.Real)
                ThrowHelper.ThrowInvalidOperation();
            Commit();
            plan.Forward(input, output, ForwardScaleFactor);
        }

        /// <summary>
        /// Executes a forward Fourier transform of complex data.
        /// </summary>
        public override void ForwardTransform(ArraySlice<DoubleComplex> input, ArraySlice<DoubleComplex> output)
        {
            if (Domain != FftDomain.Complex)
                ThrowHelper.ThrowInvalidOperation();
            Commit();
            plan.Forward(input, output, ForwardScaleFactor);
        }

        /// <summary>
        /// Executes a forward Fourier transform, overwriting the input data.
        /// </summary>
        public override void ForwardTransformInPlace(ArraySlice<DoubleComplex> input)
        {
            if (Domain != FftDomain.Complex)
                ThrowHelper.ThrowInvalidOperation();
            if (!InPlace)
                ThrowHelper.ThrowInvalidOperation();
            Commit();
            plan.Forward(input, input, ForwardScaleFactor);
        }

        /// <summary>
        /// Executes a backward Fourier transform with real output.
        /// </summary>
        public override void BackwardTransform(ArraySlice<DoubleComplex> input, ArraySlice<double> output)
        {
            if (Domain != FftDomain.Real)
                ThrowHelper.ThrowInvalidOperation();
            Commit();
            plan.Backward(input, output, BackwardScaleFactor);
        }

        /// <summary>
        /// Executes a backward Fourier transform with complex output.
        /// </summary>
        public override void BackwardTransform(ArraySlice<DoubleComplex> input, ArraySlice<DoubleComplex> output)
        {
            if (Domain != FftDomain.Complex)
                ThrowHelper.ThrowInvalidOperation();
            Commit();
            plan.Backward(input, output, BackwardScaleFactor);
        }

        /// <summary>
        /// Executes a backward Fourier transform, overwriting the input data.
        /// </summary>
        public override void BackwardTransformInPlace(ArraySlice<DoubleComplex> input)
        {
            if (Domain != FftDomain.Complex)
                ThrowHelper.ThrowInvalidOperation();
            if (!InPlace)
                ThrowHelper.ThrowInvalidOperation();
            Commit();
            plan.Backward(input, input, BackwardScaleFactor);
        }
        #endregion
    }
}
