using System;

using Extreme.Collections;

namespace Extreme.Mathematics.SignalProcessing
{
    /// <summary>
    /// Holds the tables for one-dimensional Fourier transforms of a fixed length and
    /// carries them out, as used by <see cref="ManagedFft"/>.
    /// </summary>
    /// <remarks>
    /// A length that is a power of two is transformed by an iterative radix-2 algorithm.
    /// Any other length is transformed by Bluestein's method: the transform is written as a
    /// convolution with a chirp, which is evaluated with radix-2 transforms of the first power
    /// of two that is at least twice the length minus one.
    /// The forward transform uses the kernel exp(-2 pi i jk/n), the backward transform
    /// exp(+2 pi i jk/n); neither is scaled here, the caller passes the scale factor.
    /// </remarks>
    internal sealed class ManagedFftPlan
    {
        #region Fields
        int length;
        /// <summary>
        /// The length of the radix-2 transforms: the length itself, or for Bluestein's method
        /// the convolution length.
        /// </summary>
        int size;
        /// <summary>
        /// exp(-2 pi i k/size) for k &lt; size/2.
        /// </summary>
        DoubleComplex[] roots;
        /// <summary>
        /// For Bluestein's method: the chirp exp(-pi i k^2/length) for k &lt; length, and the
        /// radix-2 transform of the convolution kernel built from its conjugate. Null for a
        /// power of two.
        /// </summary>
        DoubleComplex[] chirp, kernelTransform;
        /// <summary>
        /// Work buffer of the plan's length, so that a transform may overwrite its input.
        /// </summary>
        DoubleComplex[] work;
        #endregion

        #region Construction
        internal ManagedFftPlan(int length)
        {
            this.length = length;
            bool powerOfTwo = (length & (length - 1)) == 0;
            size = 1;
            if (powerOfTwo)
                size = length;
            else
                while (size < 2 * length - 1)
                    size <<= 1;

            roots = new DoubleComplex[size / 2];
            for (int k = 0; k < roots.Length; k++)
                roots[k] = DoubleComplex.FromPolar(1.0, -2.0 * Math.PI * k / size);
            work = new DoubleComplex[length];

            if (!powerOfTwo)
            {
                chirp = new DoubleComplex[length];
                kernelTransform = new DoubleComplex[size];
                for (int k = 0; k < length; k++)
                {
                    // k^2 is reduced modulo 2n before the angle is formed, so that the angle
                    // stays small and exact for long transforms.
                    long k2 = ((long)k * k) % (2L * length);
                    chirp[k] = DoubleComplex.FromPolar(1.0, -Math.PI * k2 / length);
                    kernelTransform[k] = chirp[k].Conjugate();
                    if (k > 0)
                        kernelTransform[size - k] = chirp[k].Conjugate();
                }
                Radix2(kernelTransform);
            }
        }
        #endregion

        #region Kernels
        /// <summary>
        /// Forward radix-2 transform of the first <c>size</c> values, in place.
        /// </summary>
        void Radix2(DoubleComplex[] a)
        {
            // Bit-reversed ordering.
            for (int i = 1, j = 0; i < size; i++)
            {
                int bit = size >> 1;
                for (; (j & bit) != 0; bit >>= 1)
                    j ^= bit;
                j ^= bit;
                if (i < j)
                {
                    DoubleComplex t = a[i];
                    a[i] = a[j];
                    a[j] = t;
                }
            }
            // Butterflies.
            for (int span = 2; span <= size; span <<= 1)
            {
                int half = span >> 1;
                int step = size / span;
                for (int i = 0; i < size; i += span)
                    for (int k = 0; k < half; k++)
                    {
                        DoubleComplex u = a[i + k];
                        DoubleComplex v = a[i + k + half] * roots[k * step];
                        a[i + k] = u + v;
                        a[i + k + half] = u - v;
                    }
            }
        }

        /// <summary>
        /// Unscaled forward transform of the values in <c>work</c>, in place.
        /// </summary>
        void Transform()
        {
            if (chirp == null)
            {
                Radix2(work);
                return;
            }
            // X[j] = w[j] * sum_k (x[k] w[k]) conj(w[j-k]), w[k] = exp(-pi i k^2/n).
            DoubleComplex[] a = new DoubleComplex[size];
            for (int k = 0; k < length; k++)
                a[k] = work[k] * chirp[k];
            Radix2(a);
            // The inverse transform of the product is conj(FFT(conj(.))) / size.
            for (int k = 0; k < size; k++)
                a[k] = (a[k] * kernelTransform[k]).Conjugate();
            Radix2(a);
            for (int k = 0; k < length; k++)
                work[k] = a[k].Conjugate() * chirp[k] * (1.0 / size);
        }

        /// <summary>
        /// Unscaled backward transform of the values in <c>work</c>, in place: the conjugate
        /// of the forward transform of the conjugate.
        /// </summary>
        void BackwardTransform()
        {
            for (int k = 0; k < length; k++)
                work[k] = work[k].Conjugate();
            Transform();
            for (int k = 0; k < length; k++)
                work[k] = work[k].Conjugate();
        }
        #endregion

        #region Transforms
        /// <summary>
        /// Forward transform of complex data. <paramref name="output"/> may be <paramref name="input"/>.
        /// </summary>
        internal void Forward(ArraySlice<DoubleComplex> input, ArraySlice<DoubleComplex> output, double scale)
        {
            for (int k = 0; k < length; k++)
                work[k] = input[k];
            Transform();
            for (int k = 0; k < length; k++)
                output[k] = work[k] * scale;
        }

        /// <summary>
        /// Forward transform of real data. Only the coefficients 0 through length/2 are
        /// written; the others are their complex conjugates.
        /// </summary>
        internal void Forward(ArraySlice<double> input, ArraySlice<DoubleComplex> output, double scale)
        {
            for (int k = 0; k < length; k++)
                work[k] = new DoubleComplex(input[k]);
            Transform();
            for (int k = 0; k <= length / 2; k++)
                output[k] = work[k] * scale;
        }

        /// <summary>
        /// Backward transform of complex data. <paramref name="output"/> may be <paramref name="input"/>.
        /// </summary>
        internal void Backward(ArraySlice<DoubleComplex> input, ArraySlice<DoubleComplex> output, double scale)
        {
            for (int k = 0; k < length; k++)
                work[k] = input[k];
            BackwardTransform();
            for (int k = 0; k < length; k++)
                output[k] = work[k] * scale;
        }

        /// <summary>
        /// Backward transform of the coefficients of a real signal. Only the coefficients
        /// 0 through length/2 are read; the others are their complex conjugates.
        /// </summary>
        internal void Backward(ArraySlice<DoubleComplex> input, ArraySlice<double> output, double scale)
        {
            for (int k = 0; k <= length / 2; k++)
                work[k] = input[k];
            for (int k = length / 2 + 1; k < length; k++)
                work[k] = input[length - k].Conjugate();
            BackwardTransform();
            for (int k = 0; k < length; k++)
                output[k] = work[k].Re * scale;
        }
        #endregion
    }
}
