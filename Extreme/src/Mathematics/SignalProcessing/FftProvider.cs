using System.Reflection;
using System.Diagnostics;
using System;
using Extreme.Mathematics.Optimization;

namespace Extreme.Mathematics.SignalProcessing
{
  /// <summary>
  /// Provides a base for creating implementations of the Fast Fourier transform
  /// for specific platforms.
  /// </summary>
  [DebuggerDisplay("{Name}")]
  public abstract class FftProvider : IImplementation, IParallelized
  {
    int maxDegreeOfParallelism;

    /// <summary>
    /// Gets the name of the provider.
    /// </summary>
    /// <value>The name of the provider.</value>
    public abstract string Name { get; }

    /// <summary>
    /// Gets the processor architecture targeted by the provider.
    /// </summary>
    /// <value>A <see cref="ProcessorArchitecture" /> value.</value>
    public abstract ProcessorArchitecture Platform { get; }

    /// <summary>
    /// Creates a <see cref="Fft" /> object.
    /// </summary>
    /// <param name="length">The length of the transform.</param>
    /// <returns>A <see cref="Fft" /> instance.</returns>
    public abstract Fft Create1DRealFft(int length);

    /// <summary>
    /// Creates a <see cref="Fft" /> object.
    /// </summary>
    /// <param name="length">The length of the transform.</param>
    /// <returns>A <see cref="Fft" /> instance.</returns>
    public abstract Fft Create1DComplexFft(int length);

    protected FftProvider()
    {
      // The license is checked in the base constructor, so every derived provider is checked
      // before its own constructor runs.
      License.EnsureLicensed();
    }

    /// <summary>
    /// Gets the type <see cref="FftProvider" />.
    /// </summary>
    /// <value>The <see cref="Type" /> object for the <see cref="FftProvider" /> class.</value>
    public Type ImplementedType
    {
      // This always returns the base type, not the derived type, so every provider reports the
      // same implemented type.
      get { return typeof(FftProvider); }
    }

    /// <summary>
    /// Gets or sets the maximal number of threads that may be used.
    /// </summary>
    public virtual int MaxDegreeOfParallelism
    {
      get
      {
        return maxDegreeOfParallelism;
      }
      set
      {
        // The value is validated and normalized before it is stored, so the field never holds an
        // unchecked value.
        maxDegreeOfParallelism = ParallelUtility.ValidatedDegreeOfParallelism(value);
      }
    }

    /// <summary>
    /// Gets a value indicating whether the parallization setting
    /// for the Fourier transforms is shared between all processors
    /// of the same type.
    /// If false, each processor has its own setting.
    /// </summary>
    /// <value>If the number of processors are shared, <see langword="true" />; otherwise, <see langword="false" />.</value>
    public virtual bool HasSharedDegreeOfParallelism
    {
      get { return false; }
    }

    /// <summary>
    /// Creates a <see cref="Fft2D" /> object.
    /// </summary>
    /// <param name="rowCount">The number of rows.</param>
    /// <param name="columnCount">The number of columns.</param>
    /// <returns>A <see cref="Fft" /> instance.</returns>
    public virtual Fft2D Create2DRealFft(int rowCount, int columnCount)
    {
      // This throws NotSupportedException unless a derived provider overrides it.
      throw new NotSupportedException();
    }

    /// <summary>
    /// Creates a <see cref="Fft" /> object.
    /// </summary>
    /// <param name="rowCount">The row count.</param>
    /// <param name="columnCount">The column count.</param>
    /// <returns>A <see cref="Fft" /> instance.</returns>
    public virtual Fft2D Create2DComplexFft(int rowCount, int columnCount)
    {
      throw new NotSupportedException();
    }
  }
}
