using System;
using System.Collections.Generic;

using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.LinearAlgebra;
using Extreme.Mathematics.LinearAlgebra.Complex;

namespace Extreme.Mathematics.SignalProcessing
{
    /// <summary>
    /// Represents a two-dimensional Fast Fourier Transform operation.
    /// </summary>
    public abstract class Fft2D : FftBase<double>
    {
        #region Transform methods
        /// <summary>
        /// Calculates the forward transform of the specified input and places the
        /// result in the specified output.
        /// </summary>
        /// <param name="input">
        /// An array containing the input.
        /// </param>
        /// <param name="output">
        /// An array where the output will be stored.
        /// </param>
        /// <remarks>
        /// <para>
        /// This method is overloaded for real and complex inputs. The types of 
        /// <paramref name="input"/> and <paramref name="output"/> specified depend on
        /// the <see cref="FftBase{T}.Domain">Domain</see> given to the
        /// constructor.
        /// </para>
        /// </remarks>
        public abstract void ForwardTransform(Array2D<Double> input, Array2D<DoubleComplex> output);
        /// <summary>
        /// Calculates the forward transform of the specified input and places the
        /// result in the specified output.
        /// </summary>
        /// <param name="input">
        /// An array containing the input.
        /// </param>
        /// <param name="output">
        /// An array where the output will be stored.
        /// </param>
        /// <remarks>
        /// <para>
        /// This method is overloaded for real and complex inputs. The types of 
        /// <paramref name="input"/> and <paramref name="output"/> specified depend on
        /// the <see cref="FftBase{T}.Domain">Domain</see> given to the
        /// constructor.
        /// </para>
        /// </remarks>
        public abstract void ForwardTransform(Array2D<DoubleComplex> input, Array2D<DoubleComplex> output);
        /// <overloads>
        /// Calculates the forward transform of the specified input.
        /// </overloads>
        /// <summary>
        /// Calculates the forward transform of the specified input, overwriting
        /// the input with the result.
        /// </summary>
        /// <param name="input">
        /// An array containing the input.
        /// </param>
        /// <remarks>
        /// <para>
        /// This method requires that the <see cref="FftBase{T}.Domain">domain</see> of 
        /// the transform is <see cref="FftDomain.Complex">Complex</see> and that the 
        /// transform is configured to work in place.
        /// </para>
        /// </remarks>
        public abstract void ForwardTransformInPlace(Array2D<DoubleComplex> input);
        /// <summary>
        /// Calculates the backward transform of the specified input and places the
        /// result in the specified output.
        /// </summary>
        /// <param name="input">
        /// An array containing the input.
        /// </param>
        /// <param name="output">
        /// An array where the output will be stored.
        /// </param>
        /// <remarks>
        /// <para>
        /// This method is overloaded for real and complex outputs. The types of 
        /// <paramref name="input"/> and <paramref name="output"/> specified depend on
        /// the <see cref="FftBase{T}.Domain">Domain</see> given to the
        /// constructor.
        /// </para>
        /// </remarks>
        public abstract void BackwardTransform(Array2D<DoubleComplex> input, Array2D<Double> output);
        /// <summary>
        /// Calculates the backward transform of the specified input and places the
        /// result in the specified output.
        /// </summary>
        /// <param name="input">
        /// An array containing the input.
        /// </param>
        /// <param name="output">
        /// An array where the output will be stored.
        /// </param>
        /// <remarks>
        /// <para>
        /// This method is overloaded for real and complex outputs. The types of 
        /// <paramref name="input"/> and <paramref name="output"/> specified depend on
        /// the <see cref="FftBase{T}.Domain">Domain</see> given to the
        /// constructor.
        /// </para>
        /// </remarks>
        public abstract void BackwardTransform(Array2D<DoubleComplex> input, Array2D<DoubleComplex> output);
        /// <overloads>
        /// Calculates the backward transform of the specified input.
        /// </overloads>
        /// <summary>
        /// Calculates the backward transform of the specified input, overwriting
        /// the input with the result.
        /// </summary>
        /// <param name="input">
        /// An array containing the input.
        /// </param>
        /// <remarks>
        /// <para>
        /// This method requires that the <see cref="FftBase{T}.Domain">domain</see> of 
        /// the transform is <see cref="FftDomain.Complex">Complex</see> and that the 
        /// transform is configured to work in place.
        /// </para>
        /// </remarks>
        public abstract void BackwardTransformInPlace(Array2D<DoubleComplex> input);
        #endregion

        #region Construction
        /// <summary>
        /// Initializes a new instance of the <see cref="Fft2D"/> class.
        /// </summary>
        /// <param name="domain">
        /// The transform domain.
        /// </param>
        /// <param name="rowCount">
        /// Number of rows.
        /// </param>
        /// <param name="columnCount">
        /// Number of columns.
        /// </param>
        /// <remarks>
        /// <para>
        /// <paramref name="rowCount"/> and <paramref name="columnCount"/> can be different, but
        /// for certain algorithms or implementations this can impose restrictions.
        /// </para>
        /// </remarks>
        protected Fft2D(FftDomain domain, int rowCount, int columnCount)
            : base(domain, rowCount, columnCount)
        {
            
        }

        /// <summary>
        /// Creates a real 2D FFT.
        /// </summary>
        public static Fft2D CreateReal(int rowCount, int columnCount)
        {
            // The row and column counts are passed on unchecked here; any limits on them are
            // enforced by the factory that builds the concrete transform.
            return CoreImplementations.Fft.Create2DRealFft(rowCount, columnCount);
        }

        /// <summary>
        /// Creates a complex 2D FFT.
        /// </summary>
        public static Fft2D CreateComplex(int rowCount, int columnCount)
        {
            // Same as the real factory, but the returned transform works in the complex domain, so
            // it accepts complex input and supports the in-place overloads.
            return CoreImplementations.Fft.Create2DComplexFft(rowCount, columnCount);
        } 
        #endregion

        #region Dense matrix transforms

        /// <summary>
        /// Calculates the 2D Fourier transform of a real matrix.
        /// </summary>
        /// <param name="input">
        /// The matrix containing the signal.
        /// </param>
        /// <param name="output">
        /// The matrix which will contain the transformed values.
        /// </param>
        public void ForwardTransform(DenseMatrix input, ComplexConjugateSignalMatrix output)
        {
            int rowCount;
            int columnCount;

            if (object.ReferenceEquals(input, null))
                throw new ArgumentNullException("input");
            if (object.ReferenceEquals(output, null))
                throw new ArgumentNullException("output");

            // Dimension 0 is the row count and dimension 1 the column count given to the
            // constructor; every matrix overload validates against these fixed sizes rather than
            // against each other.
            rowCount = GetLength(0);
            columnCount = GetLength(1);

            // Input and output must both match the configured size exactly. The conjugate-signal
            // output is checked against the full logical size, not the half it physically stores.
            if (input.RowCount != rowCount)
                throw new DimensionMismatchException(DimensionType.Row, "input", DimensionType.Row);
            if (input.ColumnCount != columnCount)
                throw new DimensionMismatchException(DimensionType.Column, "input", DimensionType.Column);
            if (output.RowCount != rowCount)
                throw new DimensionMismatchException(DimensionType.Row, "output", DimensionType.Row);
            if (output.ColumnCount != columnCount)
                throw new DimensionMismatchException(DimensionType.Column, "output", DimensionType.Column);

            // SignalStorage is the compact half-spectrum storage of the conjugate-symmetric
            // matrix, which is the layout the real array overload writes into.
            ForwardTransform(input.Storage, output.SignalStorage);
        }

        /// <summary>
        /// Calculates the 2D Fourier transform of a complex matrix.
        /// </summary>
        /// <param name="input">
        /// The matrix containing the signal.
        /// </param>
        /// <param name="output">
        /// The matrix which will contain the transformed values.
        /// </param>
        public void ForwardTransform(ComplexDenseMatrix input, ComplexDenseMatrix output)
        {
            int rowCount;
            int columnCount;

            if (object.ReferenceEquals(input, null))
                throw new ArgumentNullException("input");
            if (object.ReferenceEquals(output, null))
                throw new ArgumentNullException("output");

            // The complex path compares both matrices against the configured size, so a square
            // transform cannot be applied to a transposed rectangular pair.
            rowCount = GetLength(0);
            columnCount = GetLength(1);

            if (input.RowCount != rowCount)
                throw new DimensionMismatchException(DimensionType.Row, "input", DimensionType.Row);
            if (input.ColumnCount != columnCount)
                throw new DimensionMismatchException(DimensionType.Column, "input", DimensionType.Column);
            if (output.RowCount != rowCount)
                throw new DimensionMismatchException(DimensionType.Row, "output", DimensionType.Row);
            if (output.ColumnCount != columnCount)
                throw new DimensionMismatchException(DimensionType.Column, "output", DimensionType.Column);

            // Passing the same storage for input and output is only accepted by the array overload
            // when the transform is configured in place.
            ForwardTransform(input.Storage, output.Storage);
        }

        /// <summary>
        /// Calculates the Fourier transform of a complex signal, overwriting
        /// the contents of the input array with the results.
        /// </summary>
        /// <param name="input">
        /// An array of values referencing the signal.
        /// </param>
        /// <remarks>
        /// <para>
        /// This method requires that the domain of the transform is
        /// <see cref="FftDomain.Complex">Complex</see>.
        /// </para>
        /// </remarks>
        public void ForwardTransformInPlace(ComplexDenseMatrix input)
        {
            int rowCount;
            int columnCount;

            if (object.ReferenceEquals(input, null))
                throw new ArgumentNullException("input");

            rowCount = GetLength(0);
            columnCount = GetLength(1);

            if (input.RowCount != rowCount)
                throw new DimensionMismatchException(DimensionType.Row, "input", DimensionType.Row);
            if (input.ColumnCount != columnCount)
                throw new DimensionMismatchException(DimensionType.Column, "input", DimensionType.Column);

            // Only the shape is checked here; the array overload rejects a real domain or a
            // transform not configured in place.
            ForwardTransformInPlace(input.Storage);
        }

        /// <summary>
        /// Calculates the 2D inverse Fourier transform of a conjugate-symmetric complex valued matrix, resulting in
        /// a real matrix.
        /// </summary>
        /// <param name="input">
        /// The matrix containing the signal.
        /// </param>
        /// <param name="output">
        /// The matrix which will contain the transformed values.
        /// </param>
        public void BackwardTransform(ComplexConjugateSignalMatrix input, DenseMatrix output)
        {
            int rowCount;
            int columnCount;

            if (object.ReferenceEquals(input, null))
                throw new ArgumentNullException("input");
            if (object.ReferenceEquals(output, null))
                throw new ArgumentNullException("output");

            // For the inverse real transform the input is checked against the logical full size
            // even though only half of its columns hold data.
            rowCount = GetLength(0);
            columnCount = GetLength(1);

            if (input.RowCount != rowCount)
                throw new DimensionMismatchException(DimensionType.Row, "input", DimensionType.Row);
            if (input.ColumnCount != columnCount)
                throw new DimensionMismatchException(DimensionType.Column, "input", DimensionType.Column);
            if (output.RowCount != rowCount)
                throw new DimensionMismatchException(DimensionType.Row, "output", DimensionType.Row);
            if (output.ColumnCount != columnCount)
                throw new DimensionMismatchException(DimensionType.Column, "output", DimensionType.Column);

            // The result written into output.Storage is real; the conjugate symmetry of the input
            // is assumed, not verified.
            BackwardTransform(input.SignalStorage, output.Storage);
        }

        /// <summary>
        /// Calculates the 2D inverse Fourier transform of a complex matrix.
        /// </summary>
        /// <param name="input">
        /// The matrix containing the signal.
        /// </param>
        /// <param name="output">
        /// The matrix which will contain the transformed values.
        /// </param>
        public void BackwardTransform(ComplexDenseMatrix input, ComplexDenseMatrix output)
        {
            int rowCount;
            int columnCount;

            if (object.ReferenceEquals(input, null))
                throw new ArgumentNullException("input");
            if (object.ReferenceEquals(output, null))
                throw new ArgumentNullException("output");

            rowCount = GetLength(0);
            columnCount = GetLength(1);

            if (input.RowCount != rowCount)
                throw new DimensionMismatchException(DimensionType.Row, "input", DimensionType.Row);
            if (input.ColumnCount != columnCount)
                throw new DimensionMismatchException(DimensionType.Column, "input", DimensionType.Column);
            if (output.RowCount != rowCount)
                throw new DimensionMismatchException(DimensionType.Row, "output", DimensionType.Row);
            if (output.ColumnCount != columnCount)
                throw new DimensionMismatchException(DimensionType.Column, "output", DimensionType.Column);

            // Both dense storages are handed over directly, so any storage offset or increment on
            // the matrices is not taken into account beyond what Storage exposes.
            BackwardTransform(input.Storage, output.Storage);
        }

        /// <summary>
        /// Calculates the Fourier transform of a complex signal, overwriting
        /// the contents of the input array with the results.
        /// </summary>
        /// <param name="input">
        /// An array of values referencing the signal.
        /// </param>
        /// <remarks>
        /// <para>
        /// This method requires that the domain of the transform is
        /// <see cref="FftDomain.Complex">Complex</see>.
        /// </para>
        /// </remarks>
        public void BackwardTransformInPlace(ComplexDenseMatrix input)
        {
            int rowCount;
            int columnCount;

            if (object.ReferenceEquals(input, null))
                throw new ArgumentNullException("input");

            rowCount = GetLength(0);
            columnCount = GetLength(1);

            if (input.RowCount != rowCount)
                throw new DimensionMismatchException(DimensionType.Row, "input", DimensionType.Row);
            if (input.ColumnCount != columnCount)
                throw new DimensionMismatchException(DimensionType.Column, "input", DimensionType.Column);

            // As with the forward in-place overload, the domain and in-place configuration are
            // checked by the array overload after this shape check.
            BackwardTransformInPlace(input.Storage);
        }
        #endregion

        #region Generic Matrix Transforms

        /// <summary>
        /// Calculates the 2D Fourier transform of a matrix.
        /// </summary>
        /// <param name="input">
        /// The matrix for which the spectrum will be calculated.
        /// </param>
        /// <returns>
        /// The matrix containing the spectrum of <paramref name="input"/>.
        /// </returns>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="input"/> is <b>null</b>.
        /// </exception>
        public ComplexConjugateSignalMatrix ForwardTransform(Matrix input)
        {
            if (object.ReferenceEquals(input, null))
                throw new ArgumentNullException("input");

            // The spectrum of a real matrix is returned in conjugate-symmetric form sized like the
            // input, so no two-sided expansion is done.
            ComplexConjugateSignalMatrix output = new ComplexConjugateSignalMatrix(
                input.RowCount, input.ColumnCount);
            ForwardTransform(input, output);

            return output;
        }


        /// <summary>
        /// Calculates the 2D Fourier transform of a matrix. The results are placed in
        /// the specified output.
        /// </summary>
        /// <param name="input">
        /// The matrix for which the spectrum will be calculated.
        /// </param>
        /// <param name="output">
        /// The matrix where the result will be stored.
        /// </param>
        /// <param name="outputFormat">
        /// Specifies a certain output FftFormat. 
        /// </param>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="input"/> or <paramref name="output"/> is <b>null</b>.
        /// </exception>
        /// <exception cref="InvalidOperationException">
        /// The <see cref="FftBase{T}.Domain"/> does not permit real transforms.
        /// </exception>
        /// <exception cref="DimensionMismatchException">
        /// The dimensions of <paramref name="input"/> and <paramref name="output"/> do not match. If
        /// <paramref name="outputFormat"/> is <see cref="RealFftFormat.OneSided"/>,
        /// the number of rows of <paramref name="output"/> must equal half the number of rows
        /// of <paramref name="input"/> plus one. Otherwise,
        /// the numbers of rows of <paramref name="input"/> and <paramref name="output"/> must 
        /// be equal.
        /// </exception>
        /// <exception cref="ArgumentOutOfRangeException">
        /// <paramref name="outputFormat"/> is not a valid value.
        /// </exception>
        /// <remarks>
        /// <para>
        /// Please note that for efficiency reasons, no copy is made if the <i>output</i> is
        /// itself a ComplexConjugateSignalMatrix, or a ComplexDenseMatrix. In particular, the storage
        /// increment of the output is ignored.
        /// </para>
        /// </remarks>
        public void ForwardTransform(
            Matrix input, ComplexMatrix output, RealFftFormat outputFormat)
        {
            // This overload is only valid for real-domain transforms; the check comes before the
            // null checks, so a wrong domain wins over a null argument.
            if (Domain != FftDomain.Real)
                ThrowHelper.ThrowInvalidOperation();

            if (object.ReferenceEquals(input, null))
                throw new ArgumentNullException("input");
            if (object.ReferenceEquals(output, null))
                throw new ArgumentNullException("output");


            // Two-sided output keeps every row. One-sided output keeps rows 0 through N/2, e.g. 8
            // input rows need 5 output rows and 7 need 4.
            if (outputFormat == RealFftFormat.TwoSided)
            {
                if (output.RowCount != input.RowCount)
                    ThrowHelper.ThrowDimensionMismatch("input", "output");
            }
            else if (outputFormat == RealFftFormat.OneSided || outputFormat == RealFftFormat.OneSidedRaw)
            {
                if (output.RowCount != (input.RowCount / 2) + 1)
                    ThrowHelper.ThrowDimensionMismatch("input", "output");
            }
            else
                throw new ArgumentOutOfRangeException("outputFormat");

            // Commit must run before the transform so the one-dimensional helpers exist; it only
            // does work the first time.
            Commit();

            DenseMatrix matrix = input.AsDenseMatrix();

            // A conjugate-signal output is written directly. A dense complex output is wrapped so
            // the transform writes into its storage, and any other type gets a temporary result.
            ComplexConjugateSignalMatrix result = output as ComplexConjugateSignalMatrix;
            ComplexDenseMatrix resultMatrix = null;
            if (object.ReferenceEquals(result, null))
            {
                resultMatrix = output as ComplexDenseMatrix;

                if (!object.ReferenceEquals(resultMatrix, null))
                    result = new ComplexConjugateSignalMatrix(input.RowCount, input.ColumnCount, resultMatrix);
                else
                    result = new ComplexConjugateSignalMatrix(input.RowCount, input.ColumnCount);
            }

            ForwardTransform(matrix, result);

            if (!object.ReferenceEquals(resultMatrix, null))
            {
                // If the wrapper could not reuse the dense matrix's array, the half spectrum is
                // copied back before any expansion or scaling.
                if (resultMatrix.Storage.Values != result.SignalStorage.Values)
                    result.CopyTo(resultMatrix);

                // Expansion fills the missing half from conjugate symmetry, so the dense output
                // must have the full row count.
                if (outputFormat == RealFftFormat.TwoSided)
                    result.ExpandToTwoSided(resultMatrix.Storage);
                else if (outputFormat == RealFftFormat.OneSided)
                {
                    // In the one-sided format the interior rows 1 to (N-1)/2 are doubled to
                    // account for the dropped mirror half. Row 0, and the middle row N/2 when N is
                    // even, stay single. With N = 8 rows 1 to 3 are doubled, with N = 7 rows 1 to
                    // 3 as well.
                    ComplexMatrix complexMatrix = resultMatrix.GetSubmatrix(1,
                        (input.RowCount - 1) / 2, 0, input.ColumnCount - 1);
                    complexMatrix.Multiply(2);
                }
            }
            else
            {
                if (!object.ReferenceEquals(output, result))
                {
                    if (outputFormat == RealFftFormat.TwoSided)
                        result.CopyTo(output);
                    else
                    {
                        // For the one-sided formats only rows 0 through count/2 are copied,
                        // matching the row count checked above; the one-sided format doubles
                        // the interior rows first, as on the dense path.
                        int count = result.RowCount;
                        if (outputFormat == RealFftFormat.OneSided)
                            result.GetSubmatrix(1, (input.RowCount - 1) / 2, 0, input.ColumnCount - 1).Multiply(2);
                        for (int i = 0; i <= count / 2; i++)
                            result.GetRow(i).CopyTo(output.GetRow(i));
                    }
                }
            }
        }

        /// <summary>
        /// Calculates the 2D Fourier transform of a matrix. The results are placed in
        /// the specified output. The transformed signal is presented as a two-sided
        /// spectrum. 
        /// </summary>
        /// <param name="input">
        /// The matrix for which the spectrum will be calculated.
        /// </param>
        /// <param name="output">
        /// The matrix where the result will be stored.
        /// </param>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="input"/> or <paramref name="output"/> is <b>null</b>.
        /// </exception>
        /// <exception cref="InvalidOperationException">
        /// The <see cref="FftBase{T}.Domain"/> does not permit real transforms.
        /// </exception>
        /// <exception cref="DimensionMismatchException">
        /// The dimensions of <paramref name="input"/> and <paramref name="output"/> do not match.
        /// </exception>
        /// <remarks>
        /// <para>
        /// Please note that for efficiency reasons, no copy is made if the <i>output</i> is
        /// itself a ComplexConjugateSignalMatrix, or a ComplexDenseMatrix. In particular, the storage
        /// increment of the output is ignored.
        /// </para>
        /// </remarks>
        public void ForwardTransform(Matrix input, ComplexMatrix output)
        {
            // The two-sided format is the default, so the output must have as many rows as the
            // input.
            ForwardTransform(input, output, RealFftFormat.TwoSided);
        }

        /// <summary>
        /// Calculates the 2D Fourier transform of a matrix.
        /// </summary>
        /// <param name="input">
        /// The matrix for which the spectrum will be calculated.
        /// </param>
        /// <param name="output">
        /// The matrix where the result will be stored.
        /// </param>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="input"/> or <paramref name="output"/> is <b>null</b>.
        /// </exception>
        /// <exception cref="DimensionMismatchException">
        /// The dimensions of <paramref name="input"/> and <paramref name="output"/> do not match.
        /// </exception>
        /// <remarks>
        /// <para>
        /// Please note that for efficiency reasons, no copy is made if the <i>output</i> is
        /// a ComplexDenseMatrix. In particular, the storage increment of the output is ignored.
        /// </para>
        /// </remarks>
        /// <overloads>
        /// Calculates the 2D Fourier transform of a matrix.
        /// </overloads>
        public void ForwardTransform(ComplexMatrix input, ComplexMatrix output)
        {
            if (object.ReferenceEquals(input, null))
                throw new ArgumentNullException("input");
            if (object.ReferenceEquals(output, null))
                throw new ArgumentNullException("output");

            // A dense output receives the result directly; any other matrix type gets a temporary
            // that is copied back afterwards.
            ComplexDenseMatrix result = output as ComplexDenseMatrix;
            if (object.ReferenceEquals(result, null))
                result = new ComplexDenseMatrix(output.RowCount, output.ColumnCount);

            ForwardTransform(input.AsDenseMatrix(), result);

            // The copy only happens when a temporary was used, which keeps the dense case free of
            // extra work.
            if (!object.ReferenceEquals(output, result))
                result.CopyTo(output);
        }

        /// <summary>
        /// Calculates the 2D Fourier transform of a matrix.
        /// </summary>
        /// <param name="input">
        /// The matrix for which the spectrum will be calculated.
        /// </param>
        /// <returns>
        /// A ComplexDenseMatrix containing the spectrum of <paramref name="input"/>.
        /// </returns>
        public ComplexDenseMatrix ForwardTransform(ComplexMatrix input)
        {
            if (object.ReferenceEquals(input, null))
                throw new ArgumentNullException("input");
           
            // A fresh output matrix of the input's size is always allocated, so the input is never
            // modified.
            ComplexDenseMatrix output = new ComplexDenseMatrix(input.RowCount, input.ColumnCount);
            ForwardTransform(input.AsDenseMatrix(), output);
            return output;
        }

        /// <summary>
        /// Calculates the 2D Fourier transform of a matrix. The result overwrites
        /// the input.
        /// </summary>
        /// <param name="input">
        /// The matrix for which the spectrum will be calculated.
        /// </param>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="input"/> is <b>null</b>.
        /// </exception>
        /// <exception cref="DimensionMismatchException">
        /// The dimensions of <paramref name="input"/> do not match the transforms dimensions.
        /// </exception>
        /// <remarks>
        /// <para>
        /// Please note that for efficiency reasons, no copy is made if the <i>input</i> is
        /// a ComplexDenseMatrix.
        /// </para>
        /// </remarks>
        public void ForwardTransformInPlace(ComplexMatrix input)
        {
            if (object.ReferenceEquals(input, null))
                throw new ArgumentNullException("input");

            // If the input is not dense a dense copy is transformed and written back, so the
            // caller still sees the result in its own matrix.
            ComplexDenseMatrix result = input.AsDenseMatrix();
            ForwardTransformInPlace(result);

            if (!object.ReferenceEquals(input, result))
                result.CopyTo(input);
        }

        /// <summary>
        /// Calculates the 2D inverse Fourier transform of a matrix. The results are placed in
        /// the specified output.
        /// </summary>
        /// <param name="input">
        /// The matrix for which the inverse transform will be calculated.
        /// </param>
        /// <param name="output">
        /// The matrix where the result will be stored.
        /// </param>
        /// <param name="outputFormat">
        /// The format of the spectrum in <paramref name="input"/>.
        /// </param>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="input"/> or <paramref name="output"/> is <b>null</b>.
        /// </exception>
        /// <exception cref="InvalidOperationException">
        /// The <see cref="FftBase{T}.Domain"/> does not permit real transforms.
        /// </exception>
        /// <exception cref="DimensionMismatchException">
        /// The dimensions of <paramref name="input"/> and <paramref name="output"/> do not match.
        /// </exception>
        /// <exception cref="ArgumentOutOfRangeException">
        /// <paramref name="outputFormat"/> is not a valid value.
        /// </exception>
        /// <remarks>
        /// <para>
        /// Please note that for efficiency reasons, no copy is made if the <i>input</i> is
        /// itself a ComplexConjugateSignalMatrix, or a ComplexDenseMatrix, and no copy is made
        /// if the <i>output</i> is a DenseMatrix.
        /// </para>
        /// </remarks>
        public void BackwardTransform(
            ComplexMatrix input, Matrix output, RealFftFormat outputFormat)
        {
            // Like the forward overload, this one requires a real-domain transform and checks the
            // domain first.
            if (Domain != FftDomain.Real)
                ThrowHelper.ThrowInvalidOperation();

            if (object.ReferenceEquals(input, null))
                throw new ArgumentNullException("input");
            if (object.ReferenceEquals(output, null))
                throw new ArgumentNullException("output");

            // The row-count rule mirrors the forward case with the roles swapped: a one-sided
            // input must have output.RowCount / 2 + 1 rows.
            if (outputFormat == RealFftFormat.TwoSided)
            {
                if (output.RowCount != input.RowCount)
                    ThrowHelper.ThrowDimensionMismatch("input", "output");
            }
            else if (outputFormat == RealFftFormat.OneSided || outputFormat == RealFftFormat.OneSidedRaw)
            {
                if (input.RowCount != (output.RowCount / 2) + 1)
                    ThrowHelper.ThrowDimensionMismatch("input", "output");
            }
            else
                throw new ArgumentOutOfRangeException("outputFormat");

            Commit();

            // The output must be viewable as dense. When AsDenseMatrix returns a different object,
            // the result is copied back at the end.
            DenseMatrix matrix = output.AsDenseMatrix();

            // The wrapper is sized by the output because the logical size of the spectrum is the
            // size of the real signal being reconstructed.
            ComplexConjugateSignalMatrix inMatrix = input as ComplexConjugateSignalMatrix;

            ComplexDenseMatrix complexMatrix = null;
            if (object.ReferenceEquals(inMatrix, null))
            {
                complexMatrix = input as ComplexDenseMatrix;
                if (!object.ReferenceEquals(complexMatrix, null))
                    inMatrix = new ComplexConjugateSignalMatrix(output.RowCount, output.ColumnCount, complexMatrix);
                else
                    inMatrix = new ComplexConjugateSignalMatrix(output.RowCount, output.ColumnCount, input.AsDenseMatrix());
            }

            // The interior rows are halved before the inverse to undo the doubling applied by the
            // one-sided forward transform.
            if (outputFormat == RealFftFormat.OneSided)
            {
                ComplexMatrix preMatrix = inMatrix.GetSubmatrix(1,
                    (output.RowCount - 1) / 2, 0, output.ColumnCount - 1).Multiply(0.5);
            }

            BackwardTransform(inMatrix, matrix);

            // For a dense or conjugate-signal input the caller's storage is used, so the interior
            // rows are doubled again afterwards and the caller's spectrum is left as it was.
            if (outputFormat == RealFftFormat.OneSided
                && (input is ComplexDenseMatrix || input is ComplexConjugateSignalMatrix))
            {
                ComplexMatrix preMatrix = inMatrix.GetSubmatrix(1,
                    (output.RowCount - 1) / 2, 0, output.ColumnCount - 1).Multiply(2);
            }


            if (!object.ReferenceEquals(output, matrix))
            {
                matrix.CopyTo(output);
            }
        }

        /// <summary>
        /// Calculates the 2D inverse Fourier transform of a matrix.
        /// </summary>
        /// <param name="input">
        /// The matrix for which the inverse transform will be calculated.
        /// </param>
        /// <param name="output">
        /// The matrix where the result will be stored.
        /// </param>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="input"/> or <paramref name="output"/> is <b>null</b>.
        /// </exception>
        /// <exception cref="InvalidOperationException">
        /// The <see cref="FftBase{T}.Domain"/> does not permit real transforms.
        /// </exception>
        /// <exception cref="DimensionMismatchException">
        /// The dimensions of <paramref name="input"/> and <paramref name="output"/> do not match.
        /// </exception>
        /// <remarks>
        /// <para>
        /// Please note that for efficiency reasons, no copy is made if the <i>output</i> is
        /// itself a DenseMatrix.
        /// </para>
        /// </remarks>
        public void BackwardTransform(ComplexMatrix input, Matrix output)
        {
            // This overload takes no format argument and does no row-count validation of its own;
            // the dense overload validates against the configured size.
            if (Domain != FftDomain.Real)
                ThrowHelper.ThrowInvalidOperation();

            if (object.ReferenceEquals(input, null))
                throw new ArgumentNullException("input");
            if (object.ReferenceEquals(output, null))
                throw new ArgumentNullException("output");

            Commit();

            // A dense output receives the result directly; any other type gets a temporary that is
            // copied back.
            DenseMatrix matrix = output as DenseMatrix;
            if (object.ReferenceEquals(matrix, null))
                matrix = Matrix.Create(output.RowCount, output.ColumnCount);

            ComplexConjugateSignalMatrix inMatrix = input as ComplexConjugateSignalMatrix;

            ComplexDenseMatrix complexMatrix = null;
            if (object.ReferenceEquals(inMatrix, null))
            {
                complexMatrix = input as ComplexDenseMatrix;
                // The dense input storage is reused only when it starts at offset 0 with unit
                // stride. Otherwise the top half, rows 0 through RowCount/2, is copied into a new
                // dense matrix.
                IComplexStorage sa = complexMatrix;
                if (!object.ReferenceEquals(complexMatrix, null)
                    && sa.StorageOffset == 0 && sa.StorageIncrement == 1)
                    inMatrix = new ComplexConjugateSignalMatrix(input.RowCount, input.ColumnCount, complexMatrix);
                else
                    inMatrix = new ComplexConjugateSignalMatrix(
                        input.RowCount, input.ColumnCount,
                        input.GetSubmatrix(0, input.RowCount / 2, 0, input.ColumnCount - 1).ToDenseMatrix());
            }

            BackwardTransform(inMatrix, matrix);

            if (!object.ReferenceEquals(output, matrix))
            {
                matrix.CopyTo(output);
            }
        }

        /// <summary>
        /// Calculates the 2D inverse Fourier transform of a matrix.
        /// </summary>
        /// <param name="input">
        /// The matrix for which the inverse transform will be calculated.
        /// </param>
        /// <returns>
        /// A DenseMatrix containing the transformed values.
        /// </returns>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="input"/> is <b>null</b>.
        /// </exception>
        /// <exception cref="InvalidOperationException">
        /// The <see cref="FftBase{T}.Domain"/> does not permit real transforms.
        /// </exception>
        public DenseMatrix BackwardTransform(ComplexConjugateSignalMatrix input)
        {
            if (Domain != FftDomain.Real)
                ThrowHelper.ThrowInvalidOperation();

            if (object.ReferenceEquals(input, null))
                throw new ArgumentNullException("input");

            Commit();

            // A new real matrix is always allocated for the result, sized like the logical signal.
            DenseMatrix output = Matrix.Create(input.RowCount, input.ColumnCount);
            ComplexConjugateSignalMatrix inMatrix = input;
            // The input is already known to be non-null, so this block never runs and the input is
            // used as is.
            if (object.ReferenceEquals(inMatrix, null))
            {
                inMatrix = new ComplexConjugateSignalMatrix(
                    input.RowCount, input.ColumnCount,
                    input.GetSubmatrix(0, input.RowCount / 2, 0, input.ColumnCount - 1).ToDenseMatrix());
            }

            BackwardTransform(inMatrix, output);
            return output;
        }

       
        /// <summary>
        /// Calculates the 2D inverse Fourier transform of a matrix.
        /// </summary>
        /// <param name="input">
        /// The matrix for which the inverse transform will be calculated.
        /// </param>
        /// <param name="output">
        /// The matrix where the result will be stored.
        /// </param>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="input"/> or <paramref name="output"/> is <b>null</b>.
        /// </exception>
        /// <exception cref="DimensionMismatchException">
        /// The dimensions of <paramref name="input"/> and <paramref name="output"/> do not match.
        /// </exception>
        /// <remarks>
        /// <para>
        /// Please note that for efficiency reasons, no copy is made if the <i>output</i> is
        /// itself a ComplexDenseMatrix. In particular, the storage
        /// increment of the output is ignored.
        /// </para>
        /// </remarks>
        public void BackwardTransform(ComplexMatrix input, ComplexMatrix output)
        {
            if (object.ReferenceEquals(input, null))
                throw new ArgumentNullException("input");
            if (object.ReferenceEquals(output, null))
                throw new ArgumentNullException("output");

            // A dense output is written directly; any other type gets a temporary that is copied
            // back.
            ComplexDenseMatrix matrix = output as ComplexDenseMatrix;
            if (object.ReferenceEquals(matrix, null))
                matrix = new ComplexDenseMatrix(output.RowCount, output.ColumnCount);

            BackwardTransform(input.AsDenseMatrix(), matrix);

            if (!object.ReferenceEquals(output, matrix))
                matrix.CopyTo(output);
        }

       /// <summary>
       /// Calculates the 2D inverse Fourier transform of a matrix.
       /// </summary>
       /// <param name="input">
       /// The matrix for which the inverse transform will be calculated.
       /// </param>
       /// <returns>
       /// A ComplexDenseMatrix containing the transformed values.
       /// </returns>
       /// <exception cref="ArgumentNullException">
       /// <paramref name="input"/> is <b>null</b>.
       /// </exception>
        public ComplexDenseMatrix BackwardTransform(ComplexMatrix input)
        {
            if (object.ReferenceEquals(input, null))
                throw new ArgumentNullException("input");

            // A fresh output matrix is always allocated, so the input is not overwritten.
            ComplexDenseMatrix output = new ComplexDenseMatrix(input.RowCount, input.ColumnCount);
            BackwardTransform(input.AsDenseMatrix(), output);
            return output;
        }

        /// <summary>
        /// Calculates the 2D inverse Fourier transform of a matrix.
        /// </summary>
        /// <param name="input">
        /// The matrix for which the inverse transform will be calculated.
        /// </param>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="input"/> is <b>null</b>.
        /// </exception>
        /// <remarks>
        /// <para>
        /// Please note that for efficiency reasons, no copy is made if the <i>input</i> is
        /// itself a ComplexDenseMatrix.
        /// </para>
        /// </remarks>
        public void BackwardTransformInPlace(ComplexMatrix input)
        {
            if (object.ReferenceEquals(input, null))
                throw new ArgumentNullException("input");

            // A non-dense input is converted, transformed in place, and then copied back into the
            // caller's matrix.
            ComplexDenseMatrix matrix = input.AsDenseMatrix();
            BackwardTransformInPlace(matrix);

            if(!object.ReferenceEquals(input, matrix))
            {
            matrix.CopyTo(input);
            }
        } 
        #endregion
    }
}
