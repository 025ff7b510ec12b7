using System;
using System.Linq;

namespace Extreme.Mathematics.SignalProcessing
{
    /// <summary>
    /// Provides basic functionality of a fast Fourier transform object.
    /// </summary>
    /// <typeparam name="T">
    /// The data type of the expected input and output data.
    /// </typeparam>
    /// <remarks>
    /// <para>A fast Fourier transform does a forward and inverse transform between time and frequency
    /// domains. For details about the transformation and specific classes that derive from 
    /// FftBase&lt;T&gt;, refer to the documentation of the <strong>Extreme.Mathematics.SignalProcessing</strong> namespace.</para>
    /// <para>The size of the analysed data and the domain of the input data are fixed once an
    /// instance of an FTT class is created. The <strong>FftBase&lt;T&gt;</strong> class provides properties that describe
    /// this configuration. These properties are read-only on an FFT instance that has been committed,
    /// but read/write otherwise. This allows you to configure an FFT before the first use.
    /// <see cref="ForwardScaleFactor">ForwardScaleFactor</see> and <see cref="BackwardScaleFactor">BackwardScaleFactor</see> are scaling factors 
    /// that are applied to the result of the transform.</para>
    /// <para>The general steps of an application that uses the FFT are as follows:</para>
    /// <list type="bullet">
    /// <item>Create an instance of an FFT object with specific configuration properties.</item>
    /// <item>Execute forward and backward transforms.</item>
    /// <item>Free internal memory by disposing of or collecting the FFT object.</item>
    /// <item>If necessary, return to step 1 and change the configuration properties.</item>
    /// </list>
    /// <para>The forward and backward transform methods are not implemented on this base class.
    /// Refer to documented derived classes for individual implementations.</para>
    /// <para>There are derived single-precision (float) and double-precision (double) versions of the FFT
    /// classes. In .NET 2.0 and later versions, there are generic FFT classes that can be used with 
    /// both single- and double precision data and with any other numeric data type for which the
    /// <strong>Operations&lt;T&gt;</strong> functions are defined.
    /// See <see cref="Extreme.Mathematics.Generic.SignalProcessing.Fft&lt;T&gt;">Fft&lt;T&gt;</see>.</para>
    /// </remarks>
    /// <seealso cref="Fft"/>
    public abstract class FftBase<T> : IDisposable
    {
        /// <summary>
        /// committed only goes from false to true; no shown code ever resets it. Once set, InPlace
        /// and both scale factors refuse changes, so the configuration must be finished before the
        /// first transform.
        /// </summary>
        private bool committed;
        /// <summary>
        /// Holds one length per dimension, so its Length is the dimension count (1 or 2 here). It
        /// is fixed at construction.
        /// </summary>
        private int[] n;
        private FftDomain domain;

        // properties that are modifiable until the class is committed
        private bool inPlace;
        /// <summary>
        /// The forward scale factor defaults to 1, giving an unscaled forward transform.
        /// </summary>
        private T wF;
        /// <summary>
        /// The backward scale factor defaults to 1/N, which makes a forward followed by a backward
        /// transform an identity. For N = 8 it is 0.125.
        /// </summary>
        private T wB;

        /// <summary>
        /// Initializes a new instance of the <see cref="FftBase&lt;T&gt;"/> class.
        /// </summary>
        /// <param name="domain">
        /// A value that specifies if the input data is real or complex. 
        /// </param>
        /// <param name="length">
        /// The number of values to analyze.
        /// </param>
        protected FftBase(FftDomain domain, int length)
        {
            // License.EnsureLicensed runs before any field is set, so a failed check leaves no instance at
            // all.
            License.EnsureLicensed();

            // Fixed attributes.
            this.domain = domain;
            n = new int[] { length };

            // Modifiable properties.
            wF = Operations<T>.One;
            // A length of 0 makes this the reciprocal of zero. The outcome then depends on
            // Operations<T> for the chosen T and is not checked here.
            wB = Operations<T>.Reciprocal(Operations<T>.FromInt32(length));
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="FftBase&lt;T&gt;"/> class.
        /// </summary>
        /// <param name="domain">
        /// A value that specifies if the input data is real or complex. 
        /// </param>
        /// <param name="rowCount">
        /// The number of rows in a 2-dimensional section to analyze.
        /// </param>
        /// <param name="columnCount">
        /// The number of columns in a 2-dimensional section to analyze.
        /// </param>
        /// <remarks>
        /// <para>A fast Fourier transform based on an instance of this class can be used to
        /// analyze only data of a specified size.</para>
        /// </remarks>
        protected FftBase(FftDomain domain, int rowCount, int columnCount)
        {
            License.EnsureLicensed();

            // Fixed attributes.
            this.domain = domain;
            n = new int[] { rowCount, columnCount };

            // Modifiable properties.
            wF = Operations<T>.One;
            // For a 2-D transform the backward factor is 1/(rows*cols). For example, 4 x 8 gives
            // 1/32. The product is formed as T, not int, so it does not overflow in integer
            // arithmetic.
            wB = Operations<T>.Reciprocal(
                Operations<T>.Multiply(
                    Operations<T>.FromInt32(rowCount),
                    Operations<T>.FromInt32(columnCount)));
        }

        /// <summary>
        /// Gets the number of elements in a specified dimension.
        /// </summary>
        /// <param name="dimension">
        /// Zero-based index number of the dimension about which to get information.
        /// </param>
        /// <returns>
        /// The number of elements in a specified dimension.
        /// </returns>
        public int GetLength(int dimension)
        {
            // Valid indices are 0 .. Dimension-1. That means only 0 for a 1-D transform, and 0 or
            // 1 for a 2-D one.
            if (dimension < 0 || dimension >= n.Length)
                throw new ArgumentOutOfRangeException("dimension");
            return n[dimension];
        }

        /// <summary>
        /// Gets the number of dimensions of the data analysed by an FFT object.
        /// </summary>
        /// <value>
        /// The number of dimensions of the data analysed by an FFT object.
        /// </value>
        /// <remarks>
        /// <para>For example, a one-dimensional FFT object has a <strong>Dimension</strong>
        /// property of 1.</para>
        /// </remarks>
        public int Dimension
        {
            get
            {
                return n.Length;
            }
        }

        /// <summary>
        /// Specifies if the transform is in-place or not.
        /// </summary>
        /// <value>
        /// <strong>true</strong> if the transforms should be in-place; otherwise, <strong>false</strong>.
        /// The default value is <strong>false</strong>.
        /// </value>
        /// <remarks>
        /// <para>Note that in-place transforms result in error if the input and output formats are not
        /// compatible. In-place transforms require additional checks on the consistency of
        /// the input and output formats.</para>
        /// </remarks>
        /// <exception cref="System.InvalidOperationException">
        /// Setting the value while this instance is committed.
        /// </exception>
        public bool InPlace
        {
            get
            {
                return inPlace;
            }
            set
            {
                // Only the settable properties are guarded. Domain and lengths have no setters at
                // all.
                if (committed) ThrowHelper.ThrowInvalidOperation();
                inPlace = value;
            }
        }

        /// <summary>
        /// Gets a values that determines if the data to analyze is real or complex.
        /// </summary>
        /// <value>
        /// A value that determines if the data to analyze is real or complex.
        /// </value>
        public FftDomain Domain
        {
            get
            {
                return domain;
            }
        }

        /// <summary>
        /// Gets or sets the scaling factor for the forward transform.
        /// </summary>
        /// <value>
        /// A value that is used to scale the result of a forward transform.
        /// </value>
        /// <exception cref="System.InvalidOperationException">
        /// Setting the value while this instance is committed.
        /// </exception>
        public T ForwardScaleFactor
        {
            get
            {
                return wF;
            }
            set
            {
                if (Committed) ThrowHelper.ThrowInvalidOperation();
                wF = value;
            }
        }

        /// <summary>
        /// Gets or sets the scaling factor for the backward transform.
        /// </summary>
        /// <value>
        /// A value that is used to scale the result of a backward transform.
        /// </value>
        /// <exception cref="System.InvalidOperationException">
        /// Setting the value while this instance is committed.
        /// </exception>
        public T BackwardScaleFactor
        {
            get
            {
                return wB;
            }
            set
            {
                if (Committed) ThrowHelper.ThrowInvalidOperation();
                wB = value;
            }
        }

        /// <summary>
        /// Gets a value that specifies if the configuration is fixed.
        /// </summary>
        /// <value>
        /// <strong>true</strong> if the FFT object is committed; otherwise, <strong>false</strong>.
        /// </value>
        /// <remarks>
        /// <para><strong>Committed</strong> becomes <strong>true</strong> once
        /// <see cref="Commit">Commit</see> has been called.</para>
        /// </remarks>
        public bool Committed
        {
            get
            {
                return committed;
            }
        }

        /// <summary>
        /// Commits an FFT object and freezes the modifiable properties.
        /// </summary>
        /// <remarks>
        /// <para>After a call to <see cref="Commit"/>, the modifiable properties become read-only.</para>
        /// </remarks>
        protected virtual void Commit()
        {
            // Commit is virtual so that derived classes can allocate plans or tables here.
            // Overrides must call this base so the freeze takes effect.
            committed = true;
        }

        /// <summary>
        /// Disposes resources used by this instance.
        /// </summary>
        /// <param name="disposing">
        /// <strong>true</strong> to dispose managed resources used by this instance; otherwise, <c>false</c>.
        /// </param>
        protected virtual void Dispose(bool disposing)
        {
        }

        /// <summary>
        /// Releases all resources used by this <see cref="FftBase&lt;T&gt;"/>.
        /// </summary>
        public void Dispose()
        {
            Dispose(true);
            // There is no finalizer here, but suppressing finalization lets a derived class add
            // one without changing this method.
            System.GC.SuppressFinalize(this);
        }
    }
}
