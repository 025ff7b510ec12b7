using System;
using Extreme.Collections;
using Extreme.Mathematics.LinearAlgebra.Complex;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme.Mathematics.SignalProcessing
{
  /// <summary>
  /// Represents a vector of complex double-precision values that have
  /// a complex conjugate symmetric Fourier transform.
  /// </summary>
  /// <remarks>
  /// This class wraps a one-dimensional complex vector and interprets it
  /// as being the Fourier transform of a real signal. Because Fourier transforms
  /// of real signals exhibit complex conjugate symmetry, the actual storage
  /// is one half of the length, plus one element.
  /// </remarks>
  public sealed class ComplexConjugateSignalVector 
    : ComplexVector, IComplexStorage
  {
    ArraySlice<DoubleComplex> storage;
    int lengthPlusOne;

    internal ComplexConjugateSignalVector(int length, 
      DoubleComplex[] storageArray, int offset, int increment)
      : base(length)
    {
      // Despite the name, this is length / 2, the last index that is stored directly. Storage has
      // length / 2 + 1 elements.
      lengthPlusOne = length / 2;
      storage = new ArraySlice<DoubleComplex>(storageArray, offset, increment);
    }

    internal ComplexConjugateSignalVector(int length,
      ArraySlice<DoubleComplex> storage)
      : base(length)
    {
      lengthPlusOne = length / 2;
      this.storage = storage;
    }

    /// <summary>
    /// Initializes a new instance of the <see cref="ComplexConjugateSignalVector" /> class.
    /// </summary>
    /// <param name="length">The vector length.</param>
    public ComplexConjugateSignalVector(int length)
      : base(length)
    {
      lengthPlusOne = length / 2;
      storage = new ArraySlice<DoubleComplex>(lengthPlusOne + 1);
    }

    internal ComplexConjugateSignalVector(int length, ComplexDenseVector vector)
      : base(length)
    {
      lengthPlusOne = length / 2;
      storage = vector.Storage;
    }

    public override DoubleComplex GetValue(int index)
    {
      // For a length of 8, indexes 0 to 4 are stored. Index 6 reads the conjugate of storage[2],
      // because a real signal's transform has X[n - k] = conj(X[k]).
      if (index <= lengthPlusOne)
        return storage[index];
      else
        return storage[Length - index].Conjugate();
    }
    public override void SetValue(DoubleComplex value, int index)
    {
      // A value written to the upper half is stored as its conjugate in the mirrored slot. This
      // also changes the value read at the mirrored index.
      if (index <= lengthPlusOne)
        storage[index] = value;
      else
        storage[Length - index] = value.Conjugate();
    }

    public override ComplexVector ApplyInPlace(Func<DoubleComplex, DoubleComplex> function)
    {
      if (function == null)
        throw new ArgumentNullException("function");

      for (int i = 0; i <= lengthPlusOne; i++)
        storage[i] = function(storage[i]);

      return this;
    }

    public override ComplexVector ElementwiseMultiplyInPlace(ComplexVector vector)
    {
      if (vector == null)
        throw new ArgumentNullException("vector");
      if (this.Length != vector.Length)
        ThrowHelper.ThrowDimensionMismatch("vector");

      for (int i = 0; i <= lengthPlusOne; i++)
        storage[i] *= vector.GetValue(i);

      return this;
    }

    public override ComplexVector Multiply(DoubleComplex factor)
    {
      // Only the stored half is scaled. The mirrored half follows automatically, since conj(aX) is
      // not conj(a)X unless a is real.
      if (this.Length > 0)
        CoreImplementations.LinearAlgebra.MultiplyInPlace(lengthPlusOne + 1, factor, storage);

      return this;
    }

    internal ArraySlice<DoubleComplex> Storage
    {
      get { return storage; }
      set { storage = value; }
    }

    DoubleComplex[] IComplexStorage.StorageArray
    {
      get { return storage.Values; }
    }
    int IComplexStorage.StorageOffset
    {
      get { return storage.Offset; }
    }
    int IComplexStorage.StorageIncrement
    {
      get { return storage.Stride; }
    }
  }
}
