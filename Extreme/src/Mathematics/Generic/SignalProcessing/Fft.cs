using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic.LinearAlgebra;
using Extreme.Mathematics.SignalProcessing;

namespace Extreme.Mathematics.Generic.SignalProcessing
{
    /// <summary>
    /// Provides a generic version of a one-dimensional Fourier transform.
    /// </summary>
    /// <typeparam name="T">The data type of the input data.</typeparam>
    public abstract class Fft<T>: FftBase<T>
    {
        /// <summary>
        /// Executes a forward Fourier transform of real data.
        /// </summary>
        /// <param name="input">The data on which to operate.</param>
        /// <param name="output">The buffer to hold the result.</param>
        public abstract void ForwardTransform(ArraySlice<T> input, ArraySlice<Complex<T>> output);

        /// <summary>
        /// Executes a forward Fourier transform of complex data.
        /// </summary>
        /// <param name="input">The data on which to operate.</param>
        /// <param name="output">The buffer to hold the result.</param>
        public abstract void ForwardTransform(ArraySlice<Complex<T>> input, ArraySlice<Complex<T>> output);

        /// <summary>
        /// Executes a forward Fourier transform, overwriting the input data.
        /// </summary>
        /// <param name="input">The data on which to operate.</param>
        public abstract void ForwardTransformInPlace(ArraySlice<Complex<T>> input);

        /// <summary>
        /// Executes a backward Fourier transform with real output.
        /// </summary>
        /// <param name="input">The data on which to operate.</param>
        /// <param name="output">The buffer to hold the result.</param>
        public abstract void BackwardTransform(ArraySlice<Complex<T>> input, ArraySlice<T> output);

        /// <summary>
        /// Executes a backward Fourier transform with complex output.
        /// </summary>
        /// <param name="input">The data on which to operate.</param>
        /// <param name="output">The buffer to hold the result.</param>
        public abstract void BackwardTransform(ArraySlice<Complex<T>> input, ArraySlice<Complex<T>> output);

        /// <summary>
        /// Executes a backward Fourier transform, overwriting the input data.
        /// </summary>
        /// <param name="input">The data on which to operate.</param>
        public abstract void BackwardTransformInPlace(ArraySlice<Complex<T>> input);

        /// <summary>
        /// Initializes a new instance of the <see cref="Fft&lt;T&gt;"/> class.
        /// </summary>
        /// <param name="domain">
        /// A value that specifies if the input data is real or complex.
        /// </param>
        /// <param name="length">
        /// The length of the data to analyze.
        /// </param>
        protected Fft(FftDomain domain, int length):
            base(domain, length) { }

        /// <summary>
        /// Creates an Fft object for transforming real 1d sequences.
        /// </summary>
        /// <param name="length">
        /// The number of elements in the input sequence.
        /// </param>
        /// <returns>
        /// An object that can be used to transform real 1d sequences 
        /// of a specified length.
        /// </returns>
        public static Fft CreateReal(int length)
        {
            // Returns the non-generic Fft type, not Fft<T>.
            return Extreme.Mathematics.CoreImplementations.Fft.Create1DRealFft(length);
        }

        /// <summary>
        /// Creates an Fft object for transforming complex 1d sequences.
        /// </summary>
        /// <param name="length">
        /// The number of elements in the input sequence.
        /// </param>
        /// <returns>
        /// An object that can be used to transform complex 1d sequences 
        /// of a specified length.
        /// </returns>
        public static Fft CreateComplex(int length)
        {
            return Extreme.Mathematics.CoreImplementations.Fft.Create1DComplexFft(length);
        }

        /// <overloads>
        /// Executes forward Fourier transforms.
        /// </overloads>
        /// <summary>
        /// Executes a forward Fourier transform.
        /// </summary>
        /// <param name="input">The data on which to operate.</param>
        /// <param name="output">Complex conjugate signal to hold result.</param>
        /// <seealso cref="BackwardTransform(ComplexConjugateSignalVector&lt;Complex&lt;T&gt;&gt;,DenseVector&lt;T&gt;)"/>
        public void ForwardTransform(
            DenseVector<T> input, ComplexConjugateSignalVector<Complex<T>> output)
        {
            // Check arguments.
            if (object.ReferenceEquals(input, null))
                throw new ArgumentNullException("input");
            if (object.ReferenceEquals(output, null))
                throw new ArgumentNullException("output");
            // All typed overloads funnel through here. The lengths must equal the length fixed at
            // construction, because an instance handles only that size.
            int n = GetLength(0);
            if (input.Length != n)
                ThrowHelper.ThrowDimensionMismatch("input");
            if (output.Length != n)
                ThrowHelper.ThrowDimensionMismatch("output");

            // Perform the requested operation.
            ForwardTransform(input.Storage, output.Storage);
        }

        /// <summary>
        /// Executes a forward Fourier transform.
        /// </summary>
        /// <param name="input">The data on which to operate.</param>
        /// <param name="output">Complex data sequence to hold result.</param>
        public void ForwardTransform(
            DenseVector<Complex<T>> input, DenseVector<Complex<T>> output)
        {
            // Check arguments.
            if (object.ReferenceEquals(input, null))
                throw new ArgumentNullException("input");
            if (object.ReferenceEquals(output, null))
                throw new ArgumentNullException("output");
            int n = GetLength(0);
            if (input.Length != n)
                ThrowHelper.ThrowDimensionMismatch("input");
            if (output.Length != n)
                ThrowHelper.ThrowDimensionMismatch("output");

            // Perform the requested operation.
            ForwardTransform(input.Storage, output.Storage);
        }

        /// <summary>
        /// Executes a forward Fourier transform.
        /// </summary>
        /// <param name="input">The data on which to operate.</param>
        /// <remarks>
        /// <para>
        /// This method overwrites its input data with the transformed data.
        /// </para>
        /// </remarks>
        public void ForwardTransformInPlace(
            DenseVector<Complex<T>> input)
        {
            // Check arguments.
            if (object.ReferenceEquals(input, null))
                throw new ArgumentNullException("input");
            // In-place transforms overwrite storage, so the length must match exactly. No padding
            // or truncation is done.
            int n = GetLength(0);
            if (input.Length != n)
                ThrowHelper.ThrowDimensionMismatch("input");

            // Perform the requested operation.
            ForwardTransformInPlace(input.Storage);
        }

        /// <summary>
        /// Executes a backward Fourier transform.
        /// </summary>
        /// <param name="input">The data on which to operate.</param>
        /// <param name="output">The buffer to hold the result.</param>
        /// <seealso cref="ForwardTransform(DenseVector&lt;T&gt;,ComplexConjugateSignalVector&lt;Complex&lt;T&gt;&gt;)"/>
        public void BackwardTransform(
            ComplexConjugateSignalVector<Complex<T>> input, DenseVector<T> output)
        {
            // Check arguments.
            if (object.ReferenceEquals(input, null))
                throw new ArgumentNullException("input");
            if (object.ReferenceEquals(output, null))
                throw new ArgumentNullException("output");
            int n = GetLength(0);
            if (input.Length != n)
                ThrowHelper.ThrowDimensionMismatch("input");
            if (output.Length != n)
                ThrowHelper.ThrowDimensionMismatch("output");

            // Perform the requested operation.
            BackwardTransform(input.Storage, output.Storage);
        }

        /// <overloads>
        /// Executes a one-dimensional inverse (or backward) Fourier transform.
        /// </overloads>
        /// <summary>
        /// Executes a backward Fourier transform.
        /// </summary>
        /// <param name="input">The data on which to operate.</param>
        /// <param name="output">The buffer to hold the result.</param>
        public void BackwardTransform(
            DenseVector<Complex<T>> input, DenseVector<Complex<T>> output)
        {
            // Check arguments.
            if (object.ReferenceEquals(input, null))
                throw new ArgumentNullException("input");
            if (object.ReferenceEquals(output, null))
                throw new ArgumentNullException("output");
            int n = GetLength(0);
            if (input.Length != n)
                ThrowHelper.ThrowDimensionMismatch("input");
            if (output.Length != n)
                ThrowHelper.ThrowDimensionMismatch("output");

            // Perform the requested operation.
            BackwardTransform(input.Storage, output.Storage);
        }

        /// <summary>
        /// Executes a backward Fourier transform.
        /// </summary>
        /// <param name="input">The data on which to operate.</param>
        /// <remarks>
        /// <para>
        /// This method overwrites its input data with the transformed data.
        /// </para>
        /// </remarks>
        public void BackwardTransformInPlace(
            DenseVector<Complex<T>> input)
        {
            // Check arguments.
            if (object.ReferenceEquals(input, null))
                throw new ArgumentNullException("input");
            int n = GetLength(0);
            if (input.Length != n)
                ThrowHelper.ThrowDimensionMismatch("input");

            // Perform the requested operation.
            BackwardTransformInPlace(input.Storage);
        }

        /// <overloads>
        /// Executes forward Fourier transforms.
        /// </overloads>
        /// <summary>
        /// Executes a forward Fourier transform.
        /// </summary>
        /// <param name="input">The data on which to operate.</param>
        /// <returns>A <see cref="ComplexConjugateSignalVector&lt;T&gt;"/> with the result of the transformation.</returns>
        public ComplexConjugateSignalVector<Complex<T>> ForwardTransform(Vector<T> input)
        {
            // Check arguments.
            if (object.ReferenceEquals(input, null))
                throw new ArgumentNullException("input");

            // Prepare an output buffer.
            var output = new ComplexConjugateSignalVector<Complex<T>>(input.Length);

            // Perform the transformation using a general purpose method.
            this.ForwardTransform(input, output);

            // Done.
            return output;
        }

        /// <summary>
        /// Executes a forward Fourier transform.
        /// </summary>
        /// <param name="input">The data on which to operate.</param>
        /// <param name="output">An object to hold the transformed data.</param>
        /// <param name="outputFormat">A value that specifies the type of output.</param>
        /// <exception cref="ArgumentNullException">
        /// <i>input</i> and/or <i>output</i> is a null reference.
        /// </exception>
        /// <exception cref="System.InvalidOperationException">
        /// The domain of the transform is not real.
        /// </exception>
        /// <exception cref="System.ArgumentException">
        /// Length of <i>output</i> is not valid for the specified format.
        /// </exception>
        public void ForwardTransform(Vector<T> input, Vector<Complex<T>> output, RealFftFormat outputFormat)
        {
            // Check object state.
            if (Domain != FftDomain.Real)
                ThrowHelper.ThrowInvalidOperation();
            
            // Check arguments.
            if (object.ReferenceEquals(input, null))
                throw new ArgumentNullException("input");
            if (object.ReferenceEquals(output, null))
                throw new ArgumentNullException("output");
            if (outputFormat == RealFftFormat.TwoSided)
            {
                if (output.Length != input.Length)
                    ThrowHelper.ThrowDimensionMismatch("input", "output");
            }
            else if (outputFormat == RealFftFormat.OneSided ||
                outputFormat == RealFftFormat.OneSidedRaw)
            {
                // One-sided formats hold bins 0..n/2 only, so the output needs n/2 + 1 elements.
                // For n = 8 that is 5 elements, and for n = 7 it is 4.
                if (output.Length != input.Length / 2 + 1)
                    ThrowHelper.ThrowDimensionMismatch("input", "output");
            }
            else
            {
                // Any format value outside the three handled cases is rejected before Commit, so a
                // bad call leaves the configuration unfrozen.
                throw new ArgumentOutOfRangeException("outputFormat");
            }

            // Commit the object.
            Commit();

            // Get a "DenseVector" view on the input.
            var denseInput = input.AsDenseVector();

            // See if the output buffer is a ComplexConjugateSignalVector.
            var o =
                output as ComplexConjugateSignalVector<Complex<T>>;

            // If it is not, see if it is a DenseVector.
            DenseVector<Complex<T>> denseOutput = null;
            // A ComplexConjugateSignalVector output is written directly. A dense output is wrapped
            // so that the transform can fill its storage. Any other vector type gets a temporary
            // wrapper and a copy afterwards.
            if (object.ReferenceEquals(o, null))
            {
                denseOutput = output as DenseVector<Complex<T>>;
                if (!object.ReferenceEquals(denseOutput, null))
                    o = new ComplexConjugateSignalVector<Complex<T>>(input.Length, denseOutput);
                else
                    o = new ComplexConjugateSignalVector<Complex<T>>(input.Length);
            }
            
            // Execute the transformation.
            ForwardTransform(denseInput, o);

            // If the output vector was a dense vector, copy the result back.
            if (!object.ReferenceEquals(denseOutput, null))
            {
                // The copy is needed only when the conjugate-signal wrapper did not end up writing
                // into the caller's own array. When the two share storage, the result is already
                // in place.
                if (denseOutput.Storage.Values != o.Storage.Values)
                    o.CopyTo(denseOutput);
                if (outputFormat == RealFftFormat.TwoSided)
                {
                    int dc = denseOutput.Length;
                    // Fills the upper half from the lower half by conjugate symmetry, X[i] =
                    // conj(X[n - i]), which holds because the input is real. For n = 8 the loop
                    // sets indices 5..7 from 3..1. Index n/2 (4 here) is its own mirror and keeps
                    // its computed value.
                    for (int i = dc / 2 + 1; i < dc; i++)
                    {
                        denseOutput.SetValue(
                            Operations<Complex<T>>.Conjugate(
                                denseOutput.GetValue(dc - i)),
                            i);
                    }
                }
                else if (outputFormat == RealFftFormat.OneSided)
                {
                    // Doubles bins 1 .. (n-1)/2 so the one-sided spectrum carries the energy of
                    // the discarded negative frequencies. For n = 8 that is bins 1..3; bin 0 and
                    // the Nyquist bin 4 have no mirror and stay as they are. For n = 7 it is bins
                    // 1..3 as well. OneSidedRaw skips this scaling.
                    denseOutput.GetSubvector(1, (input.Length - 1) / 2).MultiplyInPlace(
                        Operations<Complex<T>>.FromInt32(2));
                }
            }
            else  // output is not a dense vector. copy the result in a general way.
            {
                // When output is itself the wrapper, the result is already there and nothing needs
                // copying.
                if (!object.ReferenceEquals(output, o))
                {
                    if (outputFormat == RealFftFormat.TwoSided)
                    {
                        o.CopyTo(output);
                    }
                    else
                    {
                        // Output is one-sided, but it is not a dense vector. Do it in a general way.
                        int dc = o.Length;
                        // Copies bins 0..n/2 only, matching the one-sided length checked above.
                        // OneSided doubles bins 1 .. (n-1)/2 as on the dense path.
                        for (int i = 0; i <= dc / 2; i++)
                            output.SetValue(o.GetValue(i), i);
                        if (outputFormat == RealFftFormat.OneSided)
                            output.GetSubvector(1, (dc - 1) / 2).MultiplyInPlace(
                                Operations<Complex<T>>.FromInt32(2));
                    }
                }
            }
        }

        /// <summary>
        /// Executes a forward Fourier transform.
        /// </summary>
        /// <param name="input">The data on which to operate.</param>
        /// <param name="output">Complex conjugate signal to hold result.</param>
        public void ForwardTransform(
            Vector<T> input, Vector<Complex<T>> output)
        {
            // The two-sided format is the default, so output must have the same length as input.
            ForwardTransform(input, output, RealFftFormat.TwoSided);
        }

        /// <summary>
        /// Executes a forward Fourier transform.
        /// </summary>
        /// <param name="input">The data on which to operate.</param>
        /// <param name="output">Object to hold the transformed data.</param>
        public void ForwardTransform(
            Vector<Complex<T>> input, Vector<Complex<T>> output)
        {
            // Check arguments.
            if (object.ReferenceEquals(input, null))
                throw new ArgumentNullException("input");
            if (object.ReferenceEquals(output, null))
                throw new ArgumentNullException("output");

            // See if the output buffer is dense.
            var denseOutput = output as DenseVector<Complex<T>>;
            if (object.ReferenceEquals(denseOutput, null))
                denseOutput = new DenseVector<Complex<T>>(output.Length);

            // Execute the transformation.
            ForwardTransform(input.AsDenseVector(), denseOutput);

            // If the output buffer was not dense, copy the result back.
            if (!object.ReferenceEquals(output, denseOutput))
                denseOutput.CopyTo(output);
        }

        /// <summary>
        /// Executes a forward Fourier transform.
        /// </summary>
        /// <param name="input">The data on which to operate.</param>
        /// <returns>A vector with the result of the transformation.</returns>
        public DenseVector<Complex<T>> ForwardTransform(Vector<Complex<T>> input)
        {
            // Check arguments.
            if (object.ReferenceEquals(input, null))
                throw new ArgumentNullException("input");

            // Prepare an output buffer.
            var output = new DenseVector<Complex<T>>(input.Length);

            // Perform the transformation using a general purpose method.
            this.ForwardTransform(input.AsDenseVector(), output);

            // Done.
            return output;
        }

        /// <summary>
        /// Executes a forward Fourier transform.
        /// </summary>
        /// <param name="input">The data on which to operate.</param>
        /// <remarks>
        /// <para>
        /// This method overwrites its input data with the transformed data.
        /// </para>
        /// </remarks>
        public void ForwardTransformInPlace(Vector<Complex<T>> input)
        {
            // Check arguments.
            if (object.ReferenceEquals(input, null))
                throw new ArgumentNullException("input");

            // Get a dense version of the input.
            var denseInput = input.AsDenseVector();

            // Perform the transformation using a general purpose method.
            this.ForwardTransformInPlace(denseInput);

            // If the input buffer was not dense, copy the result back.
            if (!object.ReferenceEquals(input, denseInput))
                denseInput.CopyTo(input);
        }

        /// <overloads>
        /// Executes a one-dimensional inverse (or backward) Fourier transform.
        /// </overloads>
        /// <summary>
        /// Executes a one-dimensional inverse Fourier transform.
        /// </summary>
        /// <param name="input">
        /// An object with the transform coefficients.
        /// </param>
        /// <param name="output">
        /// An object to hold the transformed data.
        /// </param>
        /// <param name="outputFormat">
        /// The format of the output data.
        /// </param>
        /// <exception cref="ArgumentNullException">
        /// <i>input</i> and/or <i>output</i> is a null reference.
        /// </exception>
        /// <exception cref="System.InvalidOperationException">
        /// The domain of the transform is not real.
        /// </exception>
        public void BackwardTransform(Vector<Complex<T>> input, Vector<T> output, RealFftFormat outputFormat)
        {
            // Check object state.
            if (Domain != FftDomain.Real)
                ThrowHelper.ThrowInvalidOperation();

            // Check arguments.
            if (object.ReferenceEquals(input, null))
                throw new ArgumentNullException("input");
            if (object.ReferenceEquals(output, null))
                throw new ArgumentNullException("output");
            if (outputFormat == RealFftFormat.TwoSided)
            {
                if (output.Length != input.Length)
                    ThrowHelper.ThrowDimensionMismatch("input", "output");
            }
            else if (outputFormat == RealFftFormat.OneSided ||
                outputFormat == RealFftFormat.OneSidedRaw)
            {
                // This is the inverse of the forward length rule: n real outputs need n/2 + 1
                // coefficients.
                if (input.Length != output.Length / 2 + 1)
                    ThrowHelper.ThrowDimensionMismatch("input", "output");
            }
            else
            {
                throw new ArgumentOutOfRangeException("outputFormat");
            }

            // Commit the object.
            Commit();

            // Get a "DenseVector" view on the output.
            var denseOutput = output.AsDenseVector();

            // See if the input buffer is a ComplexConjugateSignalVector.
            var cci =
                input as ComplexConjugateSignalVector<Complex<T>>;

            // If it is not, see if it is a DenseVector.
            DenseVector<Complex<T>> denseInput = null;
            if (object.ReferenceEquals(cci, null))
            {
                denseInput = input as DenseVector<Complex<T>>;
                if (!object.ReferenceEquals(denseInput, null))
                    cci = new ComplexConjugateSignalVector<Complex<T>>(output.Length, denseInput);
                else // Copy to a dense vector.
                    cci = new ComplexConjugateSignalVector<Complex<T>>(output.Length, input.ToDenseVector());
            }

            // Divide the coefficients by two if one-sided format is used.
            if (outputFormat == RealFftFormat.OneSided)
            {
                // Undoes the doubling applied by the OneSided forward path before inverting, so a
                // forward/backward round trip returns the original samples. This writes into the
                // caller's vector when cci wraps a dense input.
                cci.GetSubvector(1, (output.Length - 1) / 2).DivideInPlace(
                    Operations<Complex<T>>.FromInt32(2));
            }
            
            // Execute the transformation.
            BackwardTransform(cci, denseOutput);

            // If the input was one-sided, restore the coefficient.
            if (outputFormat == RealFftFormat.OneSided && input is DenseVector<Complex<T>>)
            {
                // Restores the caller's coefficients, which the halving above modified in place.
                // The restore only runs for a dense input, because for any other input type the
                // halving was applied to a private copy.
                cci.GetSubvector(1, (output.Length - 1) / 2).MultiplyInPlace(
                    Operations<Complex<T>>.FromInt32(2));
            }

            // If the output vector was not a dense vector, copy the result back.
            if (!object.ReferenceEquals(output, denseOutput))
                denseOutput.CopyTo(output);
        }

        /// <summary>
        /// Executes a real-valued, one-dimensional inverse Fourier transform.
        /// </summary>
        /// <param name="input">
        /// An object with the transform coefficients.
        /// </param>
        /// <param name="output">
        /// An object to hold the transformed data.
        /// </param>
        /// <exception cref="ArgumentNullException">
        /// <i>input</i> and/or <i>output</i> is a null reference.
        /// </exception>
        /// <exception cref="System.InvalidOperationException">
        /// The domain of the transform is not real.
        /// </exception>
        /// <remarks>
        /// <para>This method assumes a two-sided transform.</para>
        /// </remarks>
        public void BackwardTransform(Vector<Complex<T>> input, Vector<T> output)
        {
            // Check object state.
            if (Domain != FftDomain.Real)
                ThrowHelper.ThrowInvalidOperation();

            // Check arguments.
            if (object.ReferenceEquals(input, null))
                throw new ArgumentNullException("input");
            if (object.ReferenceEquals(output, null))
                throw new ArgumentNullException("output");

            // Commit the object.
            Commit();

            // See if the output buffer is a DenseVector.
            var denseOutput = output as DenseVector<T>;
            if (object.ReferenceEquals(denseOutput, null))
                denseOutput = Vector<T>.Create(output.Length);

            // See if the input buffer is a ComplexConjugateSignalVector.
            var cci =
                input as ComplexConjugateSignalVector<Complex<T>>;

            // If it is not, see if it is a DenseVector.
            DenseVector<Complex<T>> denseInput = null;
            if (object.ReferenceEquals(cci, null))
            {
                denseInput = input as DenseVector<Complex<T>>;

                // The wrapper is allowed to share the caller's storage only when that storage
                // starts at offset 0 with unit stride. Any other layout is copied first.
                if (!object.ReferenceEquals(denseInput, null) &&
                    denseInput.Storage.Offset == 0 && denseInput.Storage.Stride == 1)
                    cci = new ComplexConjugateSignalVector<Complex<T>>(input.Length, denseInput);
                else // Copy to a dense vector and try again.
                    cci = new ComplexConjugateSignalVector<Complex<T>>(input.Length, input.GetSubvector(0, input.Length / 2).ToDenseVector());
            }

            // Execute the transformation.
            BackwardTransform(cci, denseOutput);

            // Copies back only when the temporary created above was used.
            if (!object.ReferenceEquals(output, denseOutput))
                denseOutput.CopyTo(output);
        }

        /// <summary>
        /// Executes a backward Fourier transform.
        /// </summary>
        /// <param name="input">The data on which to operate.</param>
        /// <returns>The result as a <see cref="DenseVector&lt;T&gt;"/>.</returns>
        public DenseVector<T> BackwardTransform(ComplexConjugateSignalVector<Complex<T>> input)
        {
            // Check object state.
            if (Domain != FftDomain.Real)
                ThrowHelper.ThrowInvalidOperation();

            // Check arguments.
            if (object.ReferenceEquals(input, null))
                throw new ArgumentNullException("input");

            // Commit the object.
            Commit();

            // Prepare an output buffer.
            var denseOutput = Vector<T>.Create(input.Length);

            // Execute the transformation.
            BackwardTransform(input, denseOutput);

            return denseOutput;
        }

        /// <summary>
        /// Executes a backward Fourier transform.
        /// </summary>
        /// <param name="input">The data on which to operate.</param>
        /// <param name="output">The buffer to hold the result.</param>
        public void BackwardTransform(
            Vector<Complex<T>> input, Vector<Complex<T>> output)
        {
            // Check arguments.
            if (object.ReferenceEquals(input, null))
                throw new ArgumentNullException("input");
            if (object.ReferenceEquals(output, null))
                throw new ArgumentNullException("output");

            // See if the output buffer is a DenseVector.
            var denseOutput = output as DenseVector<Complex<T>>;
            if (object.ReferenceEquals(denseOutput, null))
                denseOutput = new DenseVector<Complex<T>>(output.Length);

            // Execute the transformation.
            BackwardTransform(input.AsDenseVector(), denseOutput);

            // Copies back only when a temporary dense buffer stood in for the caller's output.
            if (!object.ReferenceEquals(output, denseOutput))
                denseOutput.CopyTo(output);
        }

        /// <summary>
        /// Executes a backward Fourier transform.
        /// </summary>
        /// <param name="input">The data on which to operate.</param>
        /// <returns>A vector with the result of the transformation.</returns>
        public DenseVector<Complex<T>> BackwardTransform(Vector<Complex<T>> input)
        {
            // Check arguments.
            if (object.ReferenceEquals(input, null))
                throw new ArgumentNullException("input");

            // Prepare an output buffer.
            var output = new DenseVector<Complex<T>>(input.Length);

            // Perform the transformation using a general purpose method.
            this.BackwardTransform(input.AsDenseVector(), output);

            // Done.
            return output;
        }

        /// <summary>
        /// Executes a backward Fourier transform.
        /// </summary>
        /// <param name="input">The data on which to operate.</param>
        /// <remarks>
        /// <para>
        /// This method overwrites its input data with the transformed data.
        /// </para>
        /// </remarks>
        public void BackwardTransformInPlace(Vector<Complex<T>> input)
        {
            // Check arguments.
            if (object.ReferenceEquals(input, null))
                throw new ArgumentNullException("input");
            
            // Get a dense version of the input.
            var denseInput = input.AsDenseVector();

            // Perform the transformation using a general purpose method.
            this.BackwardTransformInPlace(denseInput);

            // If the input buffer was not dense, copy the result back.
            if (!object.ReferenceEquals(input, denseInput))
                denseInput.CopyTo(input);
        }
    }
}
