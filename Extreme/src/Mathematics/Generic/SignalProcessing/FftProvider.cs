using System;
using System.Reflection;

namespace Extreme.Mathematics.Generic.SignalProcessing
{
    /// <summary>
    /// Represents an implementation providing FFT functionality.
    /// </summary>
    /// <typeparam name="T">The type of values upon which the algorithms operate.</typeparam>
    [System.Diagnostics.DebuggerDisplay("{Name}")]
    public abstract class FftProvider<T> : IImplementation, IParallelized
    {
        /// <summary>
        /// Returns the human-readable name of the provider.
        /// </summary>
        /// <value>The human-readable name of the provider.</value>
        public abstract string Name { get; }

        /// <summary>
        /// Returns information on which processor architectures the provider supports.
        /// </summary>
        /// <value>Information on which processor architectures the provider supports.</value>
        public abstract ProcessorArchitecture Platform { get; }

        #region Constructors

        /// <summary>
        /// Initializes a new instance of type <see cref="FftProvider{T}"/>.
        /// </summary>
        protected FftProvider()
        {
            // The verification result is not used here. The call runs as a side effect each time
            // any provider is constructed.
            bool isLicensed = License.EnsureLicensed();
        }

        #endregion

        #region Methods

        /// <summary>
        /// Creates an algorithm supporting FFTs over real data.
        /// </summary>
        /// <param name="length">The number of values in the input sequence.</param>
        /// <returns>An object containing a real-data FFT implementation for the specified
        /// number of data values.</returns>
        public abstract Fft<T> Create1DRealFft(int length);

        /// <summary>
        /// Creates an algorithm supporting FFTs over complex data.
        /// </summary>
        /// <param name="length">The number of values in the input sequence.</param>
        /// <returns>An object containing a complex-data FFT implementation for the specified
        /// number of data values.</returns>
        public abstract Fft<T> Create1DComplexFft(int length);
        #endregion

        #region IImplementation Members

        /// <summary>
        /// Returns a <see cref="System.Type"/> object identifying the type
        /// for which the current instance provides an implementation.
        /// </summary>
        public Type ImplementedType
        {
            // This is always the open provider type, never the concrete subclass. That keeps every
            // derived provider registered under the same implementation slot for T.
            get { return typeof(FftProvider<T>); }
        }
        #endregion

        #region IParallelized Members

        /// <summary>
        /// The field starts at zero until the property is set. Whether zero means "unspecified" is
        /// left to the validator and to derived implementations.
        /// </summary>
        int myMaxParallelism;

        /// <summary>
        /// Gets or sets the maximum number of concurrently running threads to utilize
        /// for numerical computations.
        /// </summary>
        /// <remarks>
        /// <para>
        /// Computations generally run faster when multithreaded. But running
        /// multiple threads simultaneously can reduce total system performance,
        /// and the benefits gained from parallel processing can be offset by
        /// the need to synchronize the threads. Moreover, if you use code
        /// libraries elsewhere on the same machine, you usually do not want
        /// those libraries to consume all the available computational resources.
        /// If the <see cref="MaxDegreeOfParallelism"/> is already set, you
        /// may experiment to determine a good setting that balances the need
        /// for speed with the stress on the machine, or leave the maximum
        /// parallelism unspecified. If no maximum setting is specified,
        /// most implementations will use as many processors as are available
        /// given the current load on the system.
        /// </para>
        /// </remarks>
        /// <seealso cref="HasSharedDegreeOfParallelism"/>
        public virtual int MaxDegreeOfParallelism
        {
            get { return myMaxParallelism; }
            // Every assigned value passes through the shared validator, so an invalid thread count
            // fails or is normalized at the setter rather than at transform time.
            set { myMaxParallelism = Extreme.Mathematics.Optimization.ParallelUtility.ValidatedDegreeOfParallelism(value); }
        }

        /// <summary>
        /// Gets a value indicating whether the parallelism of the implementation
        /// is shared with other implementations.
        /// </summary>
        /// <remarks>
        /// <para>
        /// This property indicates whether adjustments to the <see cref="P:Extreme.Numerics.IParallelized.MaxDegreeOfParallelism"/>
        /// property of the implementation will affect aspects outside the scope of that particular implementation.
        /// In most cases, the value of this property is <b>false</b>, which means that changes to the
        /// <see cref="P:Extreme.Numerics.IParallelized.MaxDegreeOfParallelism"/> property result in changes limited to
        /// the behavior of the corresponding implementation only. If the property value is <b>true</b>, on the other
        /// hand, it indicates that the parallelism of the implementation is either shared among multiple implementations,
        /// or that this implementation is built on top of other implementations. In these cases, changes to the
        /// <see cref="P:Extreme.Numerics.IParallelized.MaxDegreeOfParallelism"/> property may affect other implementations as well.
        /// </para>
        /// <para>
        /// In the case of nonlinear optimization implementations, for example, implementations are often built on
        /// top of linear algebra implementations, which means that changes to the degree of parallelism of the
        /// nonlinear optimization implementation may affect the parallelism of the linear algebra implementation as well.
        /// </para>
        /// </remarks>
        /// <seealso cref="P:Extreme.Numerics.IParallelized.MaxDegreeOfParallelism"/>
        public virtual bool HasSharedDegreeOfParallelism
        {
            // By default the thread limit affects only this provider. Derived providers that share
            // threads with other implementations must override this to return true.
            get { return false; }
        }

        #endregion
        #region Methods

        /// <summary>
        /// Creates an algorithm supporting two-dimensional FFTs over real data.
        /// </summary>
        /// <param name="rowCount">The number of rows of the input data.</param>
        /// <param name="columnCount">The number of columns of the input data.</param>
        /// <returns>An object containing a two-dimensional real-data FFT implementation
        /// for the specified dimensions.</returns>
        public virtual Fft2D<T> Create2DRealFft(int rowCount, int columnCount)
        {
            // Two-dimensional support is optional for a provider. Without an override, both the
            // creation here and Fft2D.CreateReal throw NotSupportedException.
            throw new NotSupportedException();
        }

        /// <summary>
        /// Creates an algorithm supporting two-dimensional FFTs over complex data.
        /// </summary>
        /// <param name="rowCount">The number of rows of the input data.</param>
        /// <param name="columnCount">The number of columns of the input data.</param>
        /// <returns>An object containing a two-dimensional complex-data FFT implementation
        /// for the specified dimensions.</returns>
        public virtual Fft2D<T> Create2DComplexFft(int rowCount, int columnCount)
        {
            // As with the real factory, complex 2-D transforms are available only from providers
            // that override this method.
            throw new NotSupportedException();
        }
        #endregion
    }
}
