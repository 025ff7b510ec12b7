using System;
using Extreme.Collections;
using Extreme.Mathematics.Generic.LinearAlgebra;
using Extreme.Mathematics.SignalProcessing;

namespace Extreme.Mathematics.Generic.SignalProcessing
{
    /// <summary>
    /// Represents an abstract two-dimensional FFT.
    /// </summary>
    /// <typeparam name="T">The type of values over whose domain the FFT is performed.</typeparam>
    public abstract class Fft2D<T> : FftBase<T>
    {
        #region Constructors

        /// <summary>
        /// Initializes a new instance of type <see cref="Fft2D{T}"/>.
        /// </summary>
        /// <param name="domain">The domain of the input data.</param>
        /// <param name="rowCount">The number of rows in the input data.</param>
        /// <param name="columnCount">The number of columns in the input data.</param>
        protected Fft2D(FftDomain domain, int rowCount, int columnCount)
            : base(domain, rowCount, columnCount)
        {
        }

        #endregion

        #region Static methods

        /// <summary>
        /// Creates an algorithm supporting two-dimensional FFTs over real data.
        /// </summary>
        /// <param name="rowCount">The number of rows of the input data.</param>
        /// <param name="columnCount">The number of columns of the input data.</param>
        /// <returns>An object containing a two-dimensional real-data FFT implementation
        /// for the specified dimensions.</returns>
        public static Fft2D<T> CreateReal(int rowCount, int columnCount)
        {
            // The concrete transform comes from the provider registered for T. The base provider
            // throws NotSupportedException for two-dimensional transforms unless a derived
            // provider overrides the factory.
            return CoreImplementations<T>.Fft.Create2DRealFft(rowCount, columnCount);
        }

        /// <summary>
        /// Creates an algorithm supporting two-dimensional FFTs over complex data.
        /// </summary>
        /// <param name="rowCount">The number of rows of the input data.</param>
        /// <param name="columnCount">The number of columns of the input data.</param>
        /// <returns>An object containing a two-dimensional complex-data FFT implementation
        /// for the specified dimensions.</returns>
        public static Fft2D<T> CreateComplex(int rowCount, int columnCount)
        {
            return CoreImplementations<T>.Fft.Create2DComplexFft(rowCount, columnCount);
        }

        #endregion

        #region Methods

        /// <summary>
        /// Computes the forward FFT of a dense matrix.
        /// </summary>
        /// <param name="input">The spatial-domain signal.</param>
        /// <param name="output">The frequency-domain result.</param>
        public void ForwardTransform(DenseMatrix<T> input, ComplexConjugateSignalMatrix<T> output)
        {
            if (ReferenceEquals(input, null)) throw new ArgumentNullException("input");
            if (ReferenceEquals(output, null)) throw new ArgumentNullException("output");

            // The transform's fixed dimensions come from GetLength, with dimension 0 as rows and
            // dimension 1 as columns. Both matrices must match them exactly, so nothing is ever
            // padded or truncated.
            int rowCount = GetLength(0);
            int columnCount = GetLength(1);

            if (input.RowCount != rowCount) throw new DimensionMismatchException(
                DimensionType.Row, "input", DimensionType.Row);
            if (input.ColumnCount != columnCount) throw new DimensionMismatchException(
                DimensionType.Column, "input", DimensionType.Column);
            if (output.RowCount != rowCount) throw new DimensionMismatchException(
                DimensionType.Row, "output", DimensionType.Row);
            if (output.ColumnCount != columnCount) throw new DimensionMismatchException(
                DimensionType.Column, "output", DimensionType.Column);

            // Only HalfStorage is passed to the core routine, because a real signal's spectrum is
            // fully determined by half of its rows. The matching other half is produced on demand
            // by the conjugate matrix.
            ForwardTransform(input.Storage, output.Storage);
        }

        /// <summary>
        /// Computes the forward FFT of a dense matrix.
        /// </summary>
        /// <param name="input">The spatial-domain signal.</param>
        /// <param name="output">The frequency-domain result.</param>
        public void ForwardTransform(
            DenseMatrix<Complex<T>> input, DenseMatrix<Complex<T>> output)
        {
            if (ReferenceEquals(input, null)) throw new ArgumentNullException("input");
            if (ReferenceEquals(output, null)) throw new ArgumentNullException("output");

            int rowCount = GetLength(0);
            int columnCount = GetLength(1);

            if (input.RowCount != rowCount) throw new DimensionMismatchException(
                DimensionType.Row, "input", DimensionType.Row);
            if (input.ColumnCount != columnCount) throw new DimensionMismatchException(
                DimensionType.Column, "input", DimensionType.Column);
            if (output.RowCount != rowCount) throw new DimensionMismatchException(
                DimensionType.Row, "output", DimensionType.Row);
            if (output.ColumnCount != columnCount) throw new DimensionMismatchException(
                DimensionType.Column, "output", DimensionType.Column);

            ForwardTransform(input.Storage, output.Storage);
        }

        /// <summary>
        /// Computes the forward FFT of a dense matrix.
        /// </summary>
        /// <param name="input">The source data.</param>
        public void ForwardTransformInPlace(DenseMatrix<Complex<T>> input)
        {
            if (ReferenceEquals(input, null)) throw new ArgumentNullException("input");
            int rowCount = GetLength(0);
            int columnCount = GetLength(1);

            if (input.RowCount != rowCount) throw new DimensionMismatchException(
                DimensionType.Row, "input", DimensionType.Row);
            if (input.ColumnCount != columnCount) throw new DimensionMismatchException(
                DimensionType.Column, "input", DimensionType.Column);

            ForwardTransformInPlace(input.Storage);
        }

        /// <summary>
        /// Computes the backward FFT of a dense matrix.
        /// </summary>
        /// <param name="input">The input data.</param>
        /// <param name="output">The output data.</param>
        public void BackwardTransform(ComplexConjugateSignalMatrix<T> input, DenseMatrix<T> output)
        {
            if (ReferenceEquals(input, null)) throw new ArgumentNullException("input");
            if (ReferenceEquals(output, null)) throw new ArgumentNullException("output");

            int rowCount = GetLength(0);
            int columnCount = GetLength(1);

            if (input.RowCount != rowCount) throw new DimensionMismatchException(
                DimensionType.Row, "input", DimensionType.Row);
            if (input.ColumnCount != columnCount) throw new DimensionMismatchException(
                DimensionType.Column, "input", DimensionType.Column);
            if (output.RowCount != rowCount) throw new DimensionMismatchException(
                DimensionType.Row, "output", DimensionType.Row);
            if (output.ColumnCount != columnCount) throw new DimensionMismatchException(
                DimensionType.Column, "output", DimensionType.Column);

            // The inverse real transform reads only the half-spectrum. Whatever lies in the
            // conjugate half is not used.
            BackwardTransform(input.Storage, output.Storage);
        }

        /// <summary>
        /// Computes the backward FFT of a dense matrix.
        /// </summary>
        /// <param name="input">The input data.</param>
        /// <param name="output">The output data.</param>
        public void BackwardTransform(DenseMatrix<Complex<T>> input, DenseMatrix<Complex<T>> output)
        {
            if (ReferenceEquals(input, null)) throw new ArgumentNullException("input");
            if (ReferenceEquals(output, null)) throw new ArgumentNullException("output");

            int rowCount = GetLength(0);
            int columnCount = GetLength(1);

            if (input.RowCount != rowCount) throw new DimensionMismatchException(
                DimensionType.Row, "input", DimensionType.Row);
            if (input.ColumnCount != columnCount) throw new DimensionMismatchException(
                DimensionType.Column, "input", DimensionType.Column);
            if (output.RowCount != rowCount) throw new DimensionMismatchException(
                DimensionType.Row, "output", DimensionType.Row);
            if (output.ColumnCount != columnCount) throw new DimensionMismatchException(
                DimensionType.Column, "output", DimensionType.Column);

            BackwardTransform(input.Storage, output.Storage);
        }

        /// <summary>
        /// Computes the backward FFT of a dense matrix.
        /// </summary>
        /// <param name="input">The source data.</param>
        public void BackwardTransformInPlace(DenseMatrix<Complex<T>> input)
        {
            if (ReferenceEquals(input, null)) throw new ArgumentNullException("input");
            int rowCount = GetLength(0);
            int columnCount = GetLength(1);

            if (input.RowCount != rowCount) throw new DimensionMismatchException(
                DimensionType.Row, "input", DimensionType.Row);
            if (input.ColumnCount != columnCount) throw new DimensionMismatchException(
                DimensionType.Column, "input", DimensionType.Column);

            BackwardTransformInPlace(input.Storage);
        }

        /// <summary>
        /// Computes the forward FFT of a matrix.
        /// </summary>
        /// <param name="input">A matrix representing a real-valued spatial-domain signal.</param>
        /// <returns>A matrix representing the Fourier coefficients.</returns>
        public ComplexConjugateSignalMatrix<T> ForwardTransform(Matrix<T> input)
        {
            if (ReferenceEquals(input, null)) throw new ArgumentNullException("input");

            // The result is sized from the input matrix. The typed overload then verifies that
            // this size matches the transform's dimensions.
            var result = new ComplexConjugateSignalMatrix<T>(input.RowCount, input.ColumnCount);
            ForwardTransform(input, result);
            return result;
        }

        /// <summary>
        /// Computes the forward FFT of a matrix and using the specified output format.
        /// </summary>
        /// <param name="input">A matrix representing a real-valued spatial-domain signal.</param>
        /// <param name="output">A matrix to contain the results.</param>
        /// <param name="outputFormat">The format in which the Fourier coefficients
        /// are stored in <paramref name="output"/>.</param>
        public void ForwardTransform(
            Matrix<T> input, Matrix<Complex<T>> output, RealFftFormat outputFormat)
        {
            // Only a transform created over real data can accept real input. For any other domain,
            // the check throws before the arguments are examined.
            if (!(Domain == FftDomain.Real)) ThrowHelper.ThrowInvalidOperation();
            if (ReferenceEquals(input, null)) throw new ArgumentNullException("input");
            if (ReferenceEquals(output, null)) throw new ArgumentNullException("output");

            if (outputFormat == RealFftFormat.TwoSided)
            {
                if (output.RowCount != input.RowCount) ThrowHelper.ThrowDimensionMismatch("input", "output");
            }
            else if (outputFormat == RealFftFormat.OneSided || outputFormat == RealFftFormat.OneSidedRaw)
            {
                // One-sided output keeps only the first half of the rows plus one. For 8 input
                // rows, output needs 8/2 + 1 = 5 rows; for 7 input rows, 7/2 + 1 = 4 rows.
                if (output.RowCount != input.RowCount / 2 + 1) ThrowHelper.ThrowDimensionMismatch("input", "output");
            }
            else
            {
                throw new ArgumentOutOfRangeException("outputFormat");
            }

            // Commit runs only after every argument check has passed. A call that throws on bad
            // arguments therefore leaves the transform uncommitted.
            Commit();

            var inputMatrix = input.AsDenseMatrix();

            // Get the destination object, or allocate a new one
            var outputMatrix = output as ComplexConjugateSignalMatrix<T>;
            DenseMatrix<Complex<T>> genericOutputMatrix = null;
            if (ReferenceEquals(outputMatrix, null))
            {
                // A dense complex output is wrapped instead of copied, so the half-spectrum may be
                // written straight into the caller's storage. Any other kind of matrix gets a
                // fresh temporary, and the result is copied back at the end.
                genericOutputMatrix = output as DenseMatrix<Complex<T>>;
                if (!ReferenceEquals(genericOutputMatrix, null))
                {
                    outputMatrix = new ComplexConjugateSignalMatrix<T>(
                        input.RowCount, input.ColumnCount, genericOutputMatrix);
                }
                else
                {
                    outputMatrix = new ComplexConjugateSignalMatrix<T>(
                        input.RowCount, input.ColumnCount);
                }
            }

            // The real-data core writes only half of the spectrum. Everything after this call
            // rebuilds the requested layout from that half.
            ForwardTransform(inputMatrix, outputMatrix);

            // If we have a generic output matrix...
            if (!ReferenceEquals(genericOutputMatrix, null))
            {
                // Does the output matrix own the data?
                if (genericOutputMatrix.Storage.Values != outputMatrix.Storage.Values)
                    outputMatrix.CopyTo(genericOutputMatrix);

                // Fill in remainder from complex conjugate, if necessary
                if (outputFormat == RealFftFormat.TwoSided)
                    outputMatrix.FillConjugateColumns(genericOutputMatrix.Storage);
                else if (outputFormat == RealFftFormat.OneSided)
                    genericOutputMatrix.GetSubmatrix(1, (input.RowCount-1)/2, 0, input.ColumnCount - 1).MultiplyInPlace(
                        Operations<Complex<T>>.FromInt32(2));
            }
            else
            {
                // Output of an unrelated matrix type received a temporary. TwoSided copies all of
                // it. Otherwise only rows 0..rowCount/2 are copied, since the destination holds
                // just the one-sided half.
                if (!ReferenceEquals(output, outputMatrix))
                {
                    if (outputFormat == RealFftFormat.TwoSided)
                    {
                        outputMatrix.CopyTo(output);
                    }
                    else
                    {
                        int rowCount = outputMatrix.RowCount;
                        // rowCount here is the full signal row count, so rowCount/2 + 1 rows are
                        // copied. That count matches the one-sided size checked above.
                        for (int i = 0; i <= rowCount/2; i++)
                        {
                            outputMatrix.GetRow(i).CopyTo(output.GetRow(i));
                        }
                        if (outputFormat == RealFftFormat.OneSided)
                            output.GetSubmatrix(1, (rowCount-1)/2, 0, output.ColumnCount - 1).MultiplyInPlace(
                                Operations<Complex<T>>.FromInt32(2));
                    }
                }
            }
        }

        /// <summary>
        /// Computes the forward FFT of a matrix and using the specified output storage.
        /// </summary>
        /// <param name="input">A matrix representing a real-valued spatial-domain signal.</param>
        /// <param name="output">A matrix to contain the results.</param>
        public void ForwardTransform(Matrix<T> input, Matrix<Complex<T>> output)
        {
            // A plain real-to-complex call always produces the full, two-sided spectrum. Callers
            // that want only half must pass a RealFftFormat explicitly.
            ForwardTransform(input, output, RealFftFormat.TwoSided);
        }

        /// <summary>
        /// Computes the forward FFT of a matrix and using the specified output storage.
        /// </summary>
        /// <param name="input">A matrix representing a complex-valued spatial-domain signal.</param>
        /// <param name="output">A matrix to contain the results.</param>
        public void ForwardTransform(Matrix<Complex<T>> input, Matrix<Complex<T>> output)
        {
            if (ReferenceEquals(input, null)) throw new ArgumentNullException("input");
            if (ReferenceEquals(output, null)) throw new ArgumentNullException("output");

            // If the output object isn't already a dense matrix,
            // we'll provide one.
            var dmOutput = output as DenseMatrix<Complex<T>>;
            if (ReferenceEquals(dmOutput, null))
            {
                dmOutput = new DenseMatrix<Complex<T>>(output.RowCount, output.ColumnCount);
            }

            // AsDenseMatrix may return either the input itself or a dense copy. Either way the
            // core only ever sees dense storage.
            ForwardTransform(input.AsDenseMatrix(), dmOutput);

            // If the output object wasn't a dense matrix, we'll have stored the result
            // in a temporary, which we must now copy to the destination object.
            if (!ReferenceEquals(output, dmOutput))
                dmOutput.CopyTo(output);
        }

        /// <summary>
        /// Computes the forward FFT of a matrix.
        /// </summary>
        /// <param name="input">A matrix representing a complex-valued spatial-domain signal.</param>
        /// <returns>A matrix representing the Fourier coefficients.</returns>
        public DenseMatrix<Complex<T>> ForwardTransform(Matrix<Complex<T>> input)
        {
            if (ReferenceEquals(input, null)) throw new ArgumentNullException("input");

            var output = new DenseMatrix<Complex<T>>(input.RowCount, input.ColumnCount);

            ForwardTransform(input.AsDenseMatrix(), output);

            return output;
        }

        /// <summary>
        /// Computes the forward FFT of a matrix, overwriting its contents with the result.
        /// </summary>
        /// <param name="input">A matrix representing a complex-valued spatial-domain signal.</param>
        public void ForwardTransformInPlace(Matrix<Complex<T>> input)
        {
            if (ReferenceEquals(input, null)) throw new ArgumentNullException("input");

            var inputMatrix = input.AsDenseMatrix();
            ForwardTransformInPlace(inputMatrix);
            // When AsDenseMatrix produced a copy, the in-place result lives in that copy. It must
            // be written back, or the caller's matrix stays unchanged.
            if (!ReferenceEquals(input, inputMatrix))
                inputMatrix.CopyTo(input);
        }

        /// <summary>
        /// Computes the backward FFT of a matrix.
        /// </summary>
        /// <param name="input">A matrix representing the Fourier coefficients.</param>
        /// <param name="output">A matrix to contain the spatial-domain
        /// signal.</param>
        /// <param name="outputFormat">The format of the inputs.</param>
        public void BackwardTransform(
            Matrix<Complex<T>> input, Matrix<T> output, RealFftFormat outputFormat)
        {
            if (!(Domain == FftDomain.Real)) ThrowHelper.ThrowInvalidOperation();
            if (ReferenceEquals(input, null)) throw new ArgumentNullException("input");
            if (ReferenceEquals(output, null)) throw new ArgumentNullException("output");

            if (outputFormat == RealFftFormat.TwoSided)
            {
                if (output.RowCount != input.RowCount) ThrowHelper.ThrowDimensionMismatch("input", "output");
            }
            else if (outputFormat == RealFftFormat.OneSided || outputFormat == RealFftFormat.OneSidedRaw)
            {
                // This is the reverse of the forward check: the coefficient rows must equal
                // output.RowCount / 2 + 1. For 6 output rows, the input needs 4 rows.
                if (input.RowCount != output.RowCount / 2 + 1) ThrowHelper.ThrowDimensionMismatch("input", "output");
            }
            else
            {
                throw new ArgumentOutOfRangeException("outputFormat");
            }

            Commit();

            var outputMatrix = output.AsDenseMatrix();
            var inputMatrix = input as ComplexConjugateSignalMatrix<T>;
            DenseMatrix<Complex<T>> genericInputMatrix = null;
            if (ReferenceEquals(inputMatrix, null))
            {
                genericInputMatrix = input as DenseMatrix<Complex<T>>;
                if (!ReferenceEquals(genericInputMatrix, null))
                    inputMatrix = new ComplexConjugateSignalMatrix<T>(
                        output.RowCount, output.ColumnCount,
                        genericInputMatrix);
                else
                    inputMatrix = new ComplexConjugateSignalMatrix<T>(
                        output.RowCount, output.ColumnCount,
                        input.GetSubmatrix(0, output.RowCount / 2, 0, output.ColumnCount - 1).ToDenseMatrix());
            }

            // For one sided, the user data is doubled, so we must divide by 2
            if (outputFormat == RealFftFormat.OneSided)
                inputMatrix.GetSubmatrix(1, (output.RowCount-1)/2, 0, output.ColumnCount - 1)
                    .DivideInPlace(Operations<Complex<T>>.FromInt32(2));
            BackwardTransform(inputMatrix, outputMatrix);
            // For a dense input the wrapper can share the caller's storage, so the rows are
            // doubled again to restore the caller's data. A conjugate-matrix input is not restored
            // by this step.
            if (outputFormat == RealFftFormat.OneSided && input is DenseMatrix<Complex<T>>)
                inputMatrix.GetSubmatrix(1, (output.RowCount-1)/2, 0, output.ColumnCount - 1).
                    MultiplyInPlace(Operations<Complex<T>>.FromInt32(2));

            if (!ReferenceEquals(output, outputMatrix))
                outputMatrix.CopyTo(output);
        }

        /// <summary>
        /// Computes the backward FFT of a matrix.
        /// </summary>
        /// <param name="input">A matrix representing the Fourier coefficients.</param>
        /// <param name="output">A matrix to contain the spatial-domain
        /// signal.</param>
        public void BackwardTransform(Matrix<Complex<T>> input, Matrix<T> output)
        {
            if (!(Domain == FftDomain.Real)) ThrowHelper.ThrowInvalidOperation();
            if (ReferenceEquals(input, null)) throw new ArgumentNullException("input");
            if (ReferenceEquals(output, null)) throw new ArgumentNullException("output");

            Commit();

            // If the output object isn't already a dense matrix,
            // we'll provide one.
            var outputMatrix = output as DenseMatrix<T>;
            if (ReferenceEquals(outputMatrix, null))
                outputMatrix = Matrix<T>.Create(output.RowCount, output.ColumnCount);

            var inputMatrix = input as ComplexConjugateSignalMatrix<T>;
            DenseMatrix<Complex<T>> genericInputMatrix = null;
            if (ReferenceEquals(inputMatrix, null))
            {
                genericInputMatrix = input as DenseMatrix<Complex<T>>;
                // Storage is wrapped directly only when it starts at offset 0 and its leading
                // dimension equals the row count, meaning the rows are packed with no stride gaps.
                // Any other layout goes through a compact copy of the first RowCount/2 + 1 rows.
                if ((!ReferenceEquals(genericInputMatrix, null)) &&
                    genericInputMatrix.Storage.Offset == 0 &&
                    genericInputMatrix.Storage.LeadingDimension == genericInputMatrix.RowCount)
                    inputMatrix = new ComplexConjugateSignalMatrix<T>(
                        input.RowCount, input.ColumnCount,
                        genericInputMatrix);
                else
                    inputMatrix = new ComplexConjugateSignalMatrix<T>(
                        input.RowCount, input.ColumnCount,
                        input.GetSubmatrix(0, input.RowCount / 2, 0, input.ColumnCount - 1).ToDenseMatrix());
            }


            BackwardTransform(inputMatrix, outputMatrix);

            if (!ReferenceEquals(output, outputMatrix))
                outputMatrix.CopyTo(output);
        }

        /// <summary>
        /// Computes the backward FFT of a complex-conjugate signal matrix.
        /// </summary>
        /// <param name="input">A matrix representing the Fourier coefficients.</param>
        public DenseMatrix<T> BackwardTransform(ComplexConjugateSignalMatrix<T> input)
        {
            if (!(Domain == FftDomain.Real)) ThrowHelper.ThrowInvalidOperation();
            if (ReferenceEquals(input, null)) throw new ArgumentNullException("input");

            // Commit is also called by the typed overload, so calling it twice is expected here.
            Commit();

            var outputMatrix = Matrix<T>.Create(input.RowCount, input.ColumnCount);

            BackwardTransform(input, outputMatrix);

            return outputMatrix;
        }

        /// <summary>
        /// Computes the backward FFT of a matrix.
        /// </summary>
        /// <param name="input">A matrix representing the Fourier coefficients.</param>
        /// <param name="output">A matrix to contain the spatial-domain
        /// signal.</param>
        public void BackwardTransform(Matrix<Complex<T>> input, Matrix<Complex<T>> output)
        {
            if (ReferenceEquals(input, null)) throw new ArgumentNullException("input");
            if (ReferenceEquals(output, null)) throw new ArgumentNullException("output");

            var outputMatrix = output as DenseMatrix<Complex<T>>;
            if (ReferenceEquals(outputMatrix, null))
                outputMatrix = new DenseMatrix<Complex<T>>(output.RowCount, output.ColumnCount);


            BackwardTransform(input.AsDenseMatrix(), outputMatrix);

            if (!ReferenceEquals(output, outputMatrix))
                outputMatrix.CopyTo(output);
        }

        /// <summary>
        /// Computes the backward FFT of a matrix.
        /// </summary>
        /// <param name="input">A matrix representing the Fourier coefficients.</param>
        public DenseMatrix<Complex<T>> BackwardTransform(Matrix<Complex<T>> input)
        {
            if (ReferenceEquals(input, null)) throw new ArgumentNullException("input");

            var output = new DenseMatrix<Complex<T>>(input.RowCount, input.ColumnCount);

            BackwardTransform(input.AsDenseMatrix(), output);

            return output;
        }

        /// <summary>
        /// Computes the backward FFT of a matrix, overwriting the contents of the input
        /// matrix with the result.
        /// </summary>
        public void BackwardTransformInPlace(Matrix<Complex<T>> input)
        {
            if (ReferenceEquals(input, null)) throw new ArgumentNullException("input");

            var inputMatrix = input.AsDenseMatrix();
            BackwardTransformInPlace(inputMatrix);
            // As in the forward case, a dense copy made for the transform has to be written back
            // to the caller's matrix.
            if (!ReferenceEquals(input, inputMatrix))
                inputMatrix.CopyTo(input);
        }

        #region Abstract methods

        /// <summary>
        /// Computes the forward FFT of a dense matrix.
        /// </summary>
        /// <param name="input">The spatial-domain signal.</param>
        /// <param name="output">The frequency-domain result.</param>
        public abstract void ForwardTransform(
            Collections.Array2D<T> input, Collections.Array2D<Complex<T>> output);

        /// <summary>
        /// Computes the forward FFT of a dense matrix.
        /// </summary>
        /// <param name="input">The spatial-domain signal.</param>
        /// <param name="output">The frequency-domain result.</param>
        public abstract void ForwardTransform(
            Collections.Array2D<Complex<T>> input, Collections.Array2D<Complex<T>> output);

        /// <summary>
        /// Computes the forward FFT of a dense matrix.
        /// </summary>
        /// <param name="input">The source data.</param>
        public abstract void ForwardTransformInPlace(Collections.Array2D<Complex<T>> input);

        /// <summary>
        /// Computes the backward FFT of a dense matrix.
        /// </summary>
        /// <param name="input">The input data.</param>
        /// <param name="output">The output data.</param>
        public abstract void BackwardTransform(
            Collections.Array2D<Complex<T>> input, Collections.Array2D<T> output);

        /// <summary>
        /// Computes the backward FFT of a dense matrix.
        /// </summary>
        /// <param name="input">The input data.</param>
        /// <param name="output">The output data.</param>
        public abstract void BackwardTransform(
            Collections.Array2D<Complex<T>> input, Collections.Array2D<Complex<T>> output);

        /// <summary>
        /// Computes the backward FFT of a dense matrix.
        /// </summary>
        /// <param name="input">The source data.</param>
        public abstract void BackwardTransformInPlace(
            Collections.Array2D<Complex<T>> input);

        #endregion Abstract methods
        #endregion Methods
    }
}
