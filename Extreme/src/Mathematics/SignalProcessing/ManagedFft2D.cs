using System;

using Extreme.Collections;
using Extreme.Mathematics;

namespace Extreme.Mathematics.SignalProcessing
{
    /// <summary>
    /// Implements a fully managed two-dimensional FFT.
    /// </summary>
    /// <remarks>
    /// This class uses a dimension-splitting strategy for calculating two-dimensional FFTs. 
    /// It employs one-dimensional FFTs along the rows and along the columns.
    /// </remarks>
    public sealed class ManagedFft2D : Fft2D
    {
        #region Fields
        /// <summary>
        /// The provider creates the one-dimensional transforms lazily in Commit, so the transforms
        /// cannot be built until the first transform call.
        /// </summary>
        FftProvider provider;
        /// <summary>
        /// fft1 runs along rows, with length equal to the column count. fft2 runs along columns,
        /// with length equal to the row count, and is always complex and in place.
        /// </summary>
        Fft fft1, fft2;
        #endregion

        #region Construction
        internal ManagedFft2D(FftProvider provider, FftDomain domain, int rowCount, int columnCount)
            : base(domain, rowCount, columnCount)
        {
            this.provider = provider;
        }
        #endregion

        #region Commit
        /// <summary>
        /// Carries out the actual setup of the FFT object.
        /// </summary>
        protected override void Commit()
        {
            // Commit is idempotent, so each public transform can call it unconditionally.
            if (Committed)
                return;

            // When this is called the first time, we need to create the
            // 1D FFT instances along both axes.
            base.Commit();

            // In the real domain only the row pass sees real data; after it every column is
            // complex, which is why fft2 is always complex.
            if (Domain == FftDomain.Real)
                fft1 = provider.Create1DRealFft(GetLength(1));
            else
                fft1 = provider.Create1DComplexFft(GetLength(1));

            // The row pass is left unscaled and the whole 2D scale factor is applied once in the
            // column pass, so it is not applied twice.
            fft1.ForwardScaleFactor = 1;
            fft1.BackwardScaleFactor = 1;

            fft2 = provider.Create1DComplexFft(GetLength(0));
            // The column transforms run directly on column slices of the output, so fft2 has to
            // work in place.
            fft2.InPlace = true;
            fft2.ForwardScaleFactor = ForwardScaleFactor;
            fft2.BackwardScaleFactor = BackwardScaleFactor;
        } 
        #endregion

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
        /// This method is overloaded for real and complex inputs. The types of input
        /// and output arrays depend on the Domain given to the constructor.
        /// </remarks>
        public override void ForwardTransform(Array2D<Double> input, Array2D<DoubleComplex> output)
        {
            // The row pass writes count1/2+1 complex values per row into the output; only those
            // columns are then transformed.
            if (Domain != FftDomain.Real)
                ThrowHelper.ThrowInvalidOperation();
            if (object.ReferenceEquals(input, null))
                throw new ArgumentNullException("input");
            if (object.ReferenceEquals(output, null))
                throw new ArgumentNullException("output");

            Commit();
            // First, calculate the 1D FFTs along the rows
            int count0 = GetLength(0);
            for (int i = 0; i < count0; ++i)
                fft1.ForwardTransform(input.Row(i), output.Row(i));

            // Now, go through the columns of the result and transform
            // along that axis (actually, the first half should suffice)
            int count1 = GetLength(1);
            // The output of a real transform is conjugate symmetric, so only columns 0 through
            // count1/2 need the column pass. With 8 columns that is 5 columns.
            for (int i = 0; i < count1 / 2 + 1; ++i)
                fft2.ForwardTransformInPlace((ArraySlice<DoubleComplex>)output.Column(i));
        }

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
        /// This method is overloaded for real and complex inputs. The types of input
        /// and output arrays depend on the Domain given to the constructor.
        /// </remarks>
        public override void ForwardTransform(Array2D<DoubleComplex> input, Array2D<DoubleComplex> output)
        {
            if (Domain != FftDomain.Complex)
                ThrowHelper.ThrowInvalidOperation();
            // The null checks are absent here, so a null array fails inside the row pass rather
            // than with ArgumentNullException.
            if (object.ReferenceEquals(input, output) && !InPlace)
                throw new ArgumentException("The input and output are the same, but the transform was not set up for in place calculation.");

            Commit();
            // First, calculate the 1D FFTs along the rows
            int count0 = GetLength(0);
            for (int i = 0; i < count0; ++i)
                fft1.ForwardTransform(input.Row(i), output.Row(i));

            // Now, go through the columns of the result and transform
            // along that axis
            int count1 = GetLength(1);
            // For complex data every column must be transformed, because there is no symmetry to
            // exploit.
            for (int i = 0; i < count1; ++i)
                fft2.ForwardTransformInPlace((ArraySlice<DoubleComplex>)output.Column(i));
        }

        /// <summary>
        /// Calculates the forward transform of the signal given by
        /// <paramref name="input"/> and overwrites it with the
        /// result.
        /// </summary>
        /// <param name="input">
        /// An array containing the input.
        /// </param>
        /// <remarks>
        /// This method requires the <see cref="FftBase{T}.Domain">domain</see> of the transform
        /// to be <see cref="FftDomain.Complex">complex</see> and that the transform is
        /// configured to work in place.
        /// </remarks>
        public override void ForwardTransformInPlace(Array2D<DoubleComplex> input)
        {
            if (Domain != FftDomain.Complex)
                ThrowHelper.ThrowInvalidOperation();
            if (!InPlace)
                ThrowHelper.ThrowInvalidOperation();
            if (object.ReferenceEquals(input, null))
                throw new ArgumentNullException("input");

            Commit();
            // First, calculate the 1D FFTs along the rows
            int columnCount = GetLength(1);
            // A scratch buffer the length of the longer dimension serves both passes, because fft1
            // is used out of place.
            ArraySlice<DoubleComplex> work = new ArraySlice<DoubleComplex>(
                System.Math.Max(GetLength(0), columnCount));

            int count0 = GetLength(0);
            for (int i = 0; i < count0; ++i)
            {
                ArraySlice<DoubleComplex> row = input.Row(i);
                fft1.ForwardTransform(row, work);
                // The row result is copied back into the row before the next row is read, which
                // keeps the data in place.
                CoreImplementations.LinearAlgebra.Copy(columnCount, work, row);
            }

            // Now, go through the columns of the result and transform
            // along that axis
            int count1 = GetLength(1);
            for (int i = 0; i < count1; ++i)
            {
                Array1D<DoubleComplex> column = input.Column(i);
                // fft2 is configured in place, but here it is called with a separate destination
                // and the result is then copied back.
                fft2.ForwardTransform((ArraySlice<DoubleComplex>)column, work);
                CoreImplementations.LinearAlgebra.Copy(count0, work, (ArraySlice<DoubleComplex>)column);
            }
        }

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
        /// This method is overloaded for real and complex outputs. The types of input
        /// and output arrays depend on the Domain given to the constructor.
        /// </remarks>
        public override void BackwardTransform(Array2D<DoubleComplex> input, Array2D<Double> output)
        {
            if (Domain != FftDomain.Real)
                ThrowHelper.ThrowInvalidOperation();

            Commit();
            int count0 = GetLength(0);
            // The input holds only columns 0 through count1/2; the remaining columns are implied
            // by conjugate symmetry.
            int count1 = GetLength(1);

            // The input is a complex conjugate symmetric signal, therefore it is
            // sufficient to only transform half the signal into the other dimension

            Array2D<DoubleComplex> workMatrix = new Array2D<DoubleComplex>(
                   count0, count1 / 2 + 1);

            // First, go through the columns of the input and transform
            // along that axis
            for (int i = 0; i < count1 / 2 + 1; ++i)
            {
                Array1D<DoubleComplex> column = workMatrix.Column(i);
                CoreImplementations.LinearAlgebra.Copy(count0,
                    (ArraySlice<DoubleComplex>)input.Column(i), (ArraySlice<DoubleComplex>)column);
                // The column pass has to come first for the inverse, since the real row inverse
                // consumes half-length complex rows and produces real output.
                fft2.BackwardTransformInPlace((ArraySlice<DoubleComplex>)column);
            }
            // Then, calculate the 1D FFTs along the rows


            for (int i = 0; i < count0; ++i)
                fft1.BackwardTransform(workMatrix.Row(i), output.Row(i));
        }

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
        /// This method is overloaded for real and complex outputs. The types of input
        /// and output arrays depend on the Domain given to the constructor.
        /// </remarks>
        public override void BackwardTransform(Array2D<DoubleComplex> input, Array2D<DoubleComplex> output)
        {
            // Unlike the other domain checks, this one throws an argument exception rather than an
            // invalid-operation exception.
            if (Domain != FftDomain.Complex)
                throw new ArgumentException("The domain of the FFT is not complex.");
            if (object.ReferenceEquals(input, output) && !InPlace)
                throw new ArgumentException("The input and output are the same, but the transform was not set up for in place calculation.");

            Commit();
            // First, calculate the 1D FFTs along the rows
            int count0 = GetLength(0);
            for (int i = 0; i < count0; ++i)
                fft1.BackwardTransform(input.Row(i), output.Row(i));

            // Now, go through the columns of the result and transform
            // along that axis
            int count1 = GetLength(1);
            // The forward order of rows then columns is reused here; because the 2D transform is
            // separable, the order does not change the result.
            for (int i = 0; i < count1; ++i)
                fft2.BackwardTransformInPlace((ArraySlice<DoubleComplex>)output.Column(i));
        }

        /// <summary>
        /// Calculates the backward transform of the specified input and 
        /// overwrites the input with the result.
        /// </summary>
        /// <param name="input">
        /// An array containing the input and the output.
        /// </param>
        /// <remarks>
        /// This method requires the domain of the transform to be complex and that
        /// the transform is configured to work in place.
        /// </remarks>
        public override void BackwardTransformInPlace(Array2D<DoubleComplex> input)
        {
            if (Domain != FftDomain.Complex)
                ThrowHelper.ThrowInvalidOperation();
            if (!InPlace)
                ThrowHelper.ThrowInvalidOperation();

            Commit();
            // First, go through the columns of the input and transform
            // along that axis
            int count0 = GetLength(0);
            int count1 = GetLength(1);

            // This buffer is the length of a row, not a column, because it receives fft1's row
            // output. The allocation here is discarded, since it is replaced before use.
            ArraySlice<DoubleComplex> transformColumn =
                new ArraySlice<DoubleComplex>(count1);


            // The columns are transformed in place first, then each row goes through the buffer
            // because fft1 is used out of place.
            for (int i = 0; i < count1; ++i)
                fft2.BackwardTransformInPlace((ArraySlice<DoubleComplex>)input.Column(i));

            // Then, calculate the 1D FFTs along the rows
            transformColumn = new ArraySlice<DoubleComplex>(count1);

            for (int i = 0; i < count0; ++i)
            {
                ArraySlice<DoubleComplex> x = input.Row(i);
                fft1.BackwardTransform(x, transformColumn);
                // Each row is written back immediately, so the buffer can be reused for the next
                // row.
                CoreImplementations.LinearAlgebra.Copy(count1, transformColumn, x);
            }
        } 
        #endregion

    }
}
