namespace Extreme.Mathematics.LinearAlgebra.Complex
{
	using System;
	using System.Collections;
	using System.Collections.Generic;
	using Extreme.Mathematics;
	using Extreme.Collections;
	using System.Runtime.Serialization;
	using CoreImplementations = Extreme.Mathematics.CoreImplementations;
	using CloningMethod = Extreme.Mathematics.LinearAlgebra.CloningMethod;

	/// <summary>
	/// Represents a dense vector with complex components.
	/// </summary>
	[Serializable]
	public sealed partial class ComplexDenseVector : ComplexVector, IEnumerable, IComplexStorage, ICloneable, ISerializable
	{
		private ArraySlice<DoubleComplex> storage;

		#region Keep constructor internal for performance and consistency

		/// <summary>
		/// Keep the constructor internal for performance.
		/// </summary>
		internal ComplexDenseVector(int length, DoubleComplex[] storage,
			int offset, int stride)
			: base(length)
		{
			this.storage = new ArraySlice<DoubleComplex>(storage, offset, stride);
			// The slice must reach its last element, which sits at Offset + Stride * (length - 1).
			// For example, length 4, offset 2 and stride 3 need an array of at least 11 elements.
			if (this.storage.Values.Length <
				this.storage.Offset + this.storage.Stride * (length - 1))
				throw new ArgumentOutOfRangeException("length");
		}

		/// <summary>
		/// Keep the constructor internal for performance.
		/// </summary>
		internal ComplexDenseVector(int length, ArraySlice<DoubleComplex> storage)
			: base(length)
		{
			this.storage = storage;
			if (this.storage.Values.Length <
				this.storage.Offset + this.storage.Stride * (length - 1))
				throw new ArgumentOutOfRangeException("length");
		}

		#endregion

		#region Constructors and serialization support

		private ComplexDenseVector(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			if (object.ReferenceEquals(info, null))
				throw new ArgumentNullException("info");

			DoubleComplex[] vector =
				(DoubleComplex[])info.GetValue("values", typeof(DoubleComplex[]));
			// The serialized array must hold at least as many elements as the length restored by
			// the base constructor.
			if (vector.Length < this.length)
				throw new ArgumentOutOfRangeException("length");

			// The deserialized data is always compact, with offset 0 and unit stride, because
			// GetObjectData writes the result of ToArray.
			this.storage = new ArraySlice<DoubleComplex>(vector);
		}

		/// <summary>
		/// Initializes a new instance of the <b>ComplexDenseVector</b> class with the specified
		/// length.
		/// </summary>
		/// <param name="length">The number of elements in the vector.</param>
		public ComplexDenseVector(int length)
			: base(length)
		{
			if (length < 0)
				throw new ArgumentOutOfRangeException("length");
			this.storage = new ArraySlice<DoubleComplex>(length);
		}

		/// <summary>
		/// Initializes a new instance of the <b>ComplexDenseVector</b> class with the specified
		/// element values.
		/// </summary>
		[Obsolete("Use the corresponding ComplexVector.Create() method instead.")]
		public ComplexDenseVector(int length, Func<int, DoubleComplex> filler)
			: this(length)
		{
			if (object.ReferenceEquals(filler, null))
				throw new ArgumentNullException("filler");
			// The array length equals length here because the array was just allocated by
			// this(length), so the filler is called once for each index from 0 to length - 1.
			for (int i = 0; i < this.storage.Values.Length; i++)
				this.storage.Values[i] = filler(i);
		}

		/// <summary>
		/// Initializes a new instance of the <b>ComplexDenseVector</b> class
		/// from the specified component vectors.
		/// </summary>
		/// <param name="realComponents">
		/// The vector containing the real components.
		/// </param>
		/// <param name="imaginaryComponents">
		/// The vector containing the imaginary components.
		/// </param>
		/// <exception cref="ArgumentNullException">
		/// <paramref name="realComponents"/> or
		/// <paramref name="imaginaryComponents"/> is <b>null</b>.
		/// </exception>
		/// <exception cref="DimensionMismatchException">
		/// <paramref name="realComponents"/> and
		/// <paramref name="imaginaryComponents"/> are not of equal length.
		/// </exception>
		public ComplexDenseVector(double[] realComponents, double[] imaginaryComponents)
			: base(0)
		{
			if (object.ReferenceEquals(realComponents, null))
				throw new ArgumentNullException("realComponents");
			if (object.ReferenceEquals(imaginaryComponents, null))
				throw new ArgumentNullException("imaginaryComponents");
			if (realComponents.Length != imaginaryComponents.Length)
				throw new DimensionMismatchException(
					DimensionType.Length, "realComponents",
					DimensionType.Length, "imaginaryComponents");

			// The base constructor was given a length of 0, so the real length is set here once
			// the two arrays have been checked to match.
			this.length = realComponents.Length;
			this.storage = new ArraySlice<DoubleComplex>(length);
			for (int i = 0; i < length; i++)
			{
				storage.Values[i] = new DoubleComplex(realComponents[i], imaginaryComponents[i]);
			}
		}

		/// <summary>
		/// Initializes a new instance of the <b>ComplexDenseVector</b> class
		/// from the specified component array.
		/// </summary>
		/// <param name="length">The length of the vector.</param>
		/// <param name="components">The array with the vector components.</param>
		/// <param name="reuseComponentArray">
		/// If <b>true</b>, the new instance will reuse the provided array as its
		/// storage array. Otherwise, the array is copied.
		/// </param>
		public ComplexDenseVector(int length, DoubleComplex[] components,
			bool reuseComponentArray)
			: base(length)
		{
			if (object.ReferenceEquals(components, null))
				throw new ArgumentNullException("components");
			if (length < 0)
				throw new ArgumentOutOfRangeException("length");
			if (components.Length < storage.Offset + this.storage.Stride * (length - 1))
				throw new ArgumentOutOfRangeException("length");

			this.length = length;
			// Without reuse, only the first length elements are copied into a new array. With
			// reuse, the caller's array becomes the storage, and later writes to either one show
			// in the other.
			if (!reuseComponentArray)
			{
				DoubleComplex[] newVector = new DoubleComplex[length];
				Array.Copy(components, newVector, length);
				components = newVector;
			}

			this.storage = new ArraySlice<DoubleComplex>(components);
		}

		/// <summary>
		/// Initializes a new instance of the <b>ComplexDenseVector</b> class
		/// from the specified component array.
		/// </summary>
		/// <param name="length">The length of the vector.</param>
		/// <param name="components">The component array.</param>
		public ComplexDenseVector(int length, DoubleComplex[] components)
			: this(length, components, false)
		{
		}

		#endregion

		#region Basic type management

		/// <summary>
		/// Returns a copy of the vector's components as an array.
		/// </summary>
		/// <returns>An array containing the components of the current vector.</returns>
		/// <remarks>
		/// The returned array has no references in common with the vector used to create it;
		/// modifying either will not be mirrored in the other one.
		/// </remarks>
		public override DoubleComplex[] ToArray()
		{
			// Clone always allocates an array exactly length long with unit stride, so the
			// returned array holds exactly the vector's elements and shares nothing with this
			// instance.
			return ((ComplexDenseVector)this.Clone()).storage.Values;
		}

		/// <summary>
		/// Returns a vector with the same data as the current instance, but is a dense vector
		/// regardless of the type of the current instance.
		/// </summary>
		/// <returns>A <see cref="ComplexDenseVector"/> that contains the same data as the
		/// current instance.</returns>
		/// <remarks>
		/// If the current instance is a dense vector, the method returns the current instance.
		/// For other vector types, a new vector is created. Note that any changes to the
		/// elements of the returned vector will be mirrored in the original vector. When in
		/// doubt whether a modification will affect the original vector, you may use the
		/// <see cref="O:Extreme.Mathematics.LinearAlgebra.ComplexVector.Clone"/> or
		/// <see cref="ToArray"/> methods to create a truely independent copy.
		/// </remarks>
		public sealed override ComplexDenseVector AsDenseVector()
		{
			return this;
		}
		#endregion

		#region Element access

		/// <summary>
		/// Returns a value indicating whether the specified element
		/// can be modified.
		/// </summary>
		/// <param name="index">The element index.</param>
		/// <returns><b>true</b> if the element at the specified
		/// position can be modified; otherwise, <b>false</b></returns>
		public override bool IsElementWritable(int index)
		{
			// Every element of a dense vector is backed by storage, so all positions can be
			// written.
			return true;
		}

		/// <summary>
		/// Returns the value of the element at the specified index.
		/// </summary>
		/// <param name="index">The zero-based element index.</param>
		/// <returns>The value of the element at the specified position in the vector.</returns>
		/// <exception cref="ArgumentOutOfRangeException">
		/// <paramref name="index"/> is out of range.</exception>
		public override DoubleComplex GetValue(int index)
		{
			return storage[index];
		}

		/// <summary>
		/// Sets the value of the element at the specified position.
		/// </summary>
		/// <param name="value">The value to set.</param>
		/// <param name="index">The zero-based index of the element to set.</param>
		/// <exception cref="ArgumentOutOfRangeException">
		/// <paramref name="index"/> is not within the allowed range.
		/// </exception>
		/// <remarks>
		/// <para>The vector's index range is from 0 to one less than the vector's
		/// length.</para>
		/// </remarks>
		public override void SetValue(DoubleComplex value, int index)
		{
			storage[index] = value;
		}
		#endregion

		#region Cloning

		/// <summary>
		/// Replaces the storage of the current instance with a private copy of its data.
		/// </summary>
		/// <remarks>
		/// The new element array uses a unit storage increment.
		/// </remarks>
		public override void CloneData()
		{
			// The strided elements are gathered into a new compact array. Afterwards, offset is 0
			// and stride is 1, and writes no longer reach any vector that shared the old array.
			DoubleComplex[] newElements = new DoubleComplex[length];
			int index = storage.Offset;
			for (int i = 0; i < length; i++)
			{
				newElements[i] = storage.Values[index];
				index += storage.Stride;
			}

			storage = new ArraySlice<DoubleComplex>(newElements);
		}

		/// <summary>
		/// Copies the data of the current instance into the specified target vector.
		/// </summary>
		/// <param name="vector">A vector with the same length as the current vector.</param>
		/// <param name="index">The index in <paramref name="vector"/> at which to start
		/// the copy operation.</param>
		public override ComplexVector CopyTo(ComplexVector vector, int index)
		{
			if (object.ReferenceEquals(vector, null))
				throw new ArgumentNullException("vector");
			if (index < 0)
				throw new ArgumentOutOfRangeException("index");
			// The target must have room for all of this vector's elements, starting at index.
			if (index + this.length > vector.Length)
				throw Vector.CreateTooShortException("vector");

			ComplexDenseVector u = vector as ComplexDenseVector;
			if (!object.ReferenceEquals(u, null))
			{
				if (index + this.length > vector.Length)
					throw new ArgumentOutOfRangeException("index");

				bool copyArraySlice = true;
				// The aliasing checks below apply only when both vectors view the same backing
				// array. Vectors with separate arrays can never overlap.
				if (u.storage.Values == this.storage.Values)
				{
					if (u.storage.Stride == this.storage.Stride)
					{
						if (storage.Stride == 1)
						{
							// With unit stride on the same array, the source and target ranges can
							// overlap. When they do, the copy goes through a temporary array so
							// that no source element is overwritten before it is read.
							if (this.storage.Offset < u.storage.Offset + index &&
								this.storage.Offset + this.length >= u.StorageOffset + index)
								copyArraySlice = false;
						}
						else
						{
							// With a common non-unit stride, the two slices share elements only
							// when their offsets differ by a multiple of the stride. If the
							// offsets are out of step, the copy takes the buffered path.
							if (((u.storage.Offset - this.storage.Offset) % storage.Stride) == 0)
							{
								if (this.storage.Offset <
									u.storage.Offset + this.storage.Stride * index &&
									this.storage.Offset + this.storage.Stride * (this.length - 1) >=
								u.storage.Offset + this.storage.Stride * index)
									copyArraySlice = false;
							}
							else
								copyArraySlice = false;
						}
					}
					else copyArraySlice = false;
				}

				if (copyArraySlice)
				{
					CoreImplementations.LinearAlgebra.Copy(this.length, this.storage,
						u.storage.From(index));
				}
				else
				{
					// The values are snapshotted before any writes, so the copy stays correct even
					// when the source and target share storage.
					DoubleComplex[] temp = new DoubleComplex[this.length];
					this.CopyTo(temp);
					for (int i = 0; i < length; i++)
						vector[i + index] = temp[i];
				}
				return vector;
			}
			else return base.CopyTo(vector, index);
		}

		/// <summary>
		/// Copies the elements of the vector to the specified array.
		/// </summary>
		/// <param name="array">The destination array for copying the vector's
		/// elements.</param>
		/// <exception cref="ArgumentNullException">
		/// <paramref name="array"/> is <b>null</b>.
		/// </exception>
		/// <exception cref="IncompatibleArgumentLengthException">
		/// The length of <paramref name="array"/> is less than the length of the vector.
		/// </exception>
		/// <remarks>
		/// <para>This method is meant for simple cases of copying the values to an (unboxed)
		/// array. If a more flexible method is needed, the <see cref="CopyTo(ComplexVector, int)"/>
		/// method should be used.
		/// </para>
		/// <para>Since the vector's class is opaque, this method provides an alternative
		/// means of accessing the vector's values.
		/// </para>
		/// <para>If there is uncertainty about the size of the vector, the length of the
		/// array should be checked before using this method.</para>
		/// </remarks>
		public override void CopyTo(DoubleComplex[] array)
		{
			if (object.ReferenceEquals(array, null))
				throw new ArgumentNullException("array");
			// The array may be longer than the vector. Only the first length positions are
			// overwritten.
			if (length > array.Length)
				throw Vector.CreateTooShortException("array");
			CoreImplementations.LinearAlgebra.Copy(this.length, this.Storage, new ArraySlice<DoubleComplex>(array));
		}
		#endregion

		#region Operations

		/// <summary>
		/// Sets all vector elements to the specified value.
		/// </summary>
		/// <param name="value">The value with which to initialize the vector.</param>
		/// <returns>The current vector.</returns>
		public override ComplexVector SetValue(DoubleComplex value)
		{
			int index;
			// A unit stride allows a plain contiguous loop. Any other stride steps through the
			// array explicitly.
			if (this.storage.Stride == 1)
			{
				for (index = this.storage.Offset; index < this.storage.Offset + this.length; index++)
					storage.Values[index] = value;
			}
			else
			{
				int i = this.storage.Offset;
				for (index = 0; index < length; index++)
				{
					storage.Values[i] = value;
					i += storage.Stride;
				}
			}
			return this;
		}
		#endregion

		#region Arithmetic operations

		/// <summary>
		/// Adds the specified vector to the current vector after multiplying it by the specified scalar factor.
		/// </summary>
		/// <remarks>
		/// This method modifies the current vector. If a non-modifying vector addition is needed, use
		/// the <see cref="S:Negate"/> or the <b>+</b> operator.
		/// </remarks>
		/// <exception cref="ArgumentNullException"><paramref name="vector"/> is <b>null</b>.</exception>
		/// <exception cref="IncompatibleArgumentLengthException"><paramref name="vector"/> and the
		/// current vector are not of equal length.</exception>
		public override ComplexVector Add(DoubleComplex factor, ComplexVector vector)
		{
			if (object.ReferenceEquals(vector, null))
				throw new ArgumentNullException("vector");
			// Lengths must match exactly, because the kernel walks both slices for the same number
			// of elements.
			if (this.Length != vector.Length)
				throw Vector.CreateTooShortException("vector");

			ComplexDenseVector u = vector as ComplexDenseVector;
			if (!object.ReferenceEquals(u, null))
			{
				// A zero factor leaves the vector unchanged, so the kernel call is skipped
				// entirely.
				if (factor != DoubleComplex.Zero)
					CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(this.length,
						factor, u.Storage, this.storage);
				return this;
			}
			else
				return base.Add(factor, vector);
		}

		/// <summary>
		/// Copies the first vector into the last vector, then adds the multiplicand,
		/// multiplied by the specified factor, to the last vector.
		/// </summary>
		internal static void AddAndAssign(ComplexDenseVector vector1,
			DoubleComplex factor, ComplexDenseVector multiplicand,
			ComplexDenseVector vector2)
		{
			// The copy must come before the update. If vector2 is the same object as multiplicand,
			// the result therefore uses the values that were just copied.
			CoreImplementations.LinearAlgebra.Copy(vector1.Length, vector1.storage, vector2.storage);
			CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(vector1.Length,
				factor, multiplicand.storage, vector2.storage);
		}

		/// <summary>
		/// Adds the specified scalar multiple product to the current vector and returns the current vector.
		/// </summary>
		/// <exception cref="ArgumentNullException"><paramref name="matrix"/> or
		/// <paramref name="vector"/> is <b>null</b>.</exception>
		/// <exception cref="DimensionMismatchException"><paramref name="matrix"/> and the
		/// current vector are not compatible, or <paramref name="matrix"/> and <paramref name="vector"/>
		/// are not compatible for multiplication (column number of matrix and vector length do
		/// not match).</exception>
		public override ComplexVector Add(DoubleComplex factor,
			ComplexMatrix matrix, ComplexVector vector)
		{
			if (object.ReferenceEquals(matrix, null))
				throw new ArgumentNullException("matrix");
			if (object.ReferenceEquals(vector, null))
				throw new ArgumentNullException("vector");
			// The matrix row count must equal this vector's length, and its column count must
			// equal the length of the multiplied vector.
			if (matrix.RowCount != this.Length)
				throw new DimensionMismatchException(DimensionType.Row, "matrix",
					DimensionType.Length);
			if (matrix.ColumnCount != vector.Length)
				throw new DimensionMismatchException(DimensionType.Row, "matrix",
					DimensionType.Length, "vector");

			ComplexDenseVector u = vector as ComplexDenseVector;
			if (object.ReferenceEquals(u, null))
				return base.Add(factor, matrix, vector);

			// The product is accumulated directly into this vector with a beta of one, which adds
			// factor * matrix * vector to the existing values.
			ComplexDenseVector product = matrix.AddProductToVector(
				factor, vector, TransposeOperation.None, DoubleComplex.One, this);
			return this;
		}

		/// <summary>
		/// Multiplies the vector by a constant and returns the current vector.
		/// </summary>
		public override ComplexVector Multiply(DoubleComplex factor)
		{
			// An empty vector needs no scaling, so the kernel is not called with a length of zero.
			if (this.length > 0)
				CoreImplementations.LinearAlgebra.MultiplyInPlace(this.length
					, factor, storage);
			return this;
		}
		#endregion

		#region Dot product

		/// <summary>
		/// Returns the dot product of the current vector with the specified vector.
		/// </summary>
		/// <exception cref="ArgumentNullException"><paramref name="vector"/> is <b>null</b>.</exception>
		/// <exception cref="IncompatibleArgumentLengthException"><paramref name="vector"/> and
		/// the current vector are not of equal length.</exception>
		/// <remarks>
		/// Returns the usual dot product (scalar product) of the vectors. For example, for real
		/// vectors <b>u</b> and <b>v</b>, it computes the sum of products of the components.
		/// For complex vectors, each component of <paramref name="vector"/> is conjugated before
		/// being used in the multiplication.
		/// </remarks>
		public override DoubleComplex DotProduct(ComplexVector vector)
		{
			if (object.ReferenceEquals(vector, null))
				throw new ArgumentNullException("vector");
			// Non-dense arguments use the base implementation. Dense ones go to the kernel, which
			// conjugates the argument's components.
			if (this.length != vector.length)
				throw Vector.CreateTooShortException("vector");
			ComplexDenseVector u = vector as ComplexDenseVector;
			if (object.ReferenceEquals(u, null))
				return base.DotProduct(vector);

			return CoreImplementations.LinearAlgebra.ConjugateDotProduct(this.length,
				this.storage, u.Storage);
		}
		#endregion

		#region Norms

		/// <summary>
		/// Returns the norm of order p.
		/// </summary>
		/// <param name="order">The order of the norm.</param>
		/// <returns>The p-norm of the vector.</returns>
		protected override double NormInternal(int order)
		{
			switch (order)
			{
				// Orders 1 and 2 go to dedicated kernels. Every other integer order sums |x|^order
				// and takes the order-th root. For example, order 3 on magnitudes 1 and 2 gives (1
				// + 8)^(1/3), which is about 2.08.
				case 1:
					return CoreImplementations.LinearAlgebra.RealOneNorm(this.length, this.storage);
				case 2:
					return CoreImplementations.LinearAlgebra.TwoNorm(this.length, this.storage);
			}
			double sum = 0;
			int index = this.storage.Offset;
			for (int i = 0; i < this.length; i++)
			{
				sum += Elementary.Pow(this.storage.Values[index].Magnitude, order);
				index += this.storage.Stride;
			}
			return Math.Pow(sum, 1d / order);
		}

		/// <summary>
		/// Returns the norm of order p.
		/// </summary>
		/// <param name="order">The order of the norm.</param>
		/// <returns>The p-norm of the vector.</returns>
		protected override double NormInternal(double order)
		{
			// A fractional order uses Math.Pow on each magnitude. The result is the order-th root
			// of the sum of the powered magnitudes.
			double sum = 0;
			int index = this.storage.Offset;
			for (int i = 0; i < this.length; i++)
			{
				sum += Math.Pow(this.storage.Values[index].Magnitude, order);
				index += this.storage.Stride;
			}
			return Math.Pow(sum, 1d / order);
		}
		#endregion

		#region Value bounds

		/// <summary>
		/// Returns the maximum absolute value of any of the vector's components.
		/// </summary>
		public override double AbsoluteMax()
		{
			if (this.length == 0)
				return 0.0;

			// NaN magnitudes are skipped until a comparable value is found, because any comparison
			// with NaN is false. If every element is NaN, the loop stops at the end and NaN is
			// returned.
			double max = double.NaN;

			// Find the first non-NaN value
			int index = this.storage.Offset;
			int i = 0;
			double absValue = this.storage.Values[index].Magnitude;
			while (Elementary.IsNaN(absValue))
			{
				i++;
				if (i == this.length)
					break;
				index += this.storage.Stride;
				absValue = this.storage.Values[index].Magnitude;
			}
			max = absValue;

			// The scan resumes at the first non-NaN element, so later NaN values never replace the
			// maximum.
			while (i < length)
			{
				absValue = this.storage.Values[index].Magnitude;
				if (absValue > max)
					max = absValue;
				index += this.storage.Stride;
				i++;
			}
			return max;
		}

		/// <summary>
		/// Returns the minimum absolute value of any of the vector's components.
		/// </summary>
		public override double AbsoluteMin()
		{
			if (this.length == 0)
				return 0.0;

			// The first element seeds the minimum, and the loop starts from the second element. If
			// the vector is empty, the method returns before this point, so the read never goes
			// out of range.
			double min = this.storage.Values[this.storage.Offset].Magnitude;
			int index = this.storage.Offset + this.storage.Stride;

			for (int i = 1; i < this.length; i++)
			{
				if (this.storage.Values[index].Magnitude < min)
					min = this.storage.Values[index].Magnitude;
				index += this.storage.Stride;
			}
			return min;
		}

		/// <summary>
		/// Returns the index of the element with the greatest absolute value.
		/// </summary>
		/// <returns>The index of the first vector element with the greatest absolute value.</returns>
		public override int AbsoluteMaxIndex()
		{
			return base.AbsoluteMaxIndex();
		}

		/// <summary>
		/// Returns the index of the element with the least absolute value.
		/// </summary>
		/// <returns>The index of the first vector element with the smallest absolute value.</returns>
		/// <overloads>
		/// Returns the index of the element with the least absolute value.
		/// </overloads>
		public override int AbsoluteMinIndex()
		{
			// An empty vector has no minimum element, so -1 signals that there is no index.
			if (this.length == 0)
				return -1;

			int minIndex = 0;
			// Ties keep the earlier index because the comparison is strict.
			double min = this.storage.Values[this.storage.Offset].Magnitude;
			int index = this.storage.Offset + this.storage.Stride;

			for (int i = 1; i < this.length; i++)
			{
				if (this.storage.Values[index].Magnitude < min)
				{
					min = this.storage.Values[index].Magnitude;
					minIndex = i;
				}
				index += this.storage.Stride;
			}
			return minIndex;
		}
		#endregion

		#region Other general methods

		/// <summary>
		/// Returns a vector that contains a sequence of elements of this
		/// vector.
		/// </summary>
		/// <param name="startIndex">The index of the first element to include
		/// in the subvector.</param>.
		/// <param name="endIndex">The index of the final element to include
		/// in the subvector.</param>.
		/// <param name="stride">The number of consecutive elements of the original
		/// vector that are combined into one element of the returned vector.</param>.
		/// <returns>A subvector of this vector.</returns>
		/// <exception cref="ArgumentOutOfRangeException"><paramref name="startIndex"/>,
		/// <paramref name="endIndex"/>, or both, are not valid index values for this
		/// vector.
		/// </exception>
		public override ComplexVector GetSubvector(int startIndex, int endIndex, int stride)
		{
			if (startIndex < 0 || startIndex > this.length)
				throw new ArgumentOutOfRangeException("startIndex");
			if (endIndex > this.length || endIndex < 0)
				throw new ArgumentOutOfRangeException("endIndex");
			// A subvector shares the parent's array, so writes through it appear in this vector.
			// The element count includes both ends. For example, startIndex 2 and endIndex 6 give
			// 5 elements.
			if (stride == 1)
				return new ComplexDenseVector(1 + endIndex - startIndex,
					storage.Values, storage.Offset + startIndex * storage.Stride,
					storage.Stride);
			else
				return new ComplexDenseVector(1 + (endIndex - startIndex) / stride,
					storage.Values, storage.Offset + startIndex * storage.Stride,
					storage.Stride * stride);
		}

		/// <summary>
		/// Applies the specified function to all elements of the current vector
		/// (modifying it in-place), and returns the modified vector.
		/// </summary>
		/// <param name="function">The function to apply to the elements.</param>
		/// <returns>The updated current vector.</returns>
		/// <remarks>
		/// This method provides a convenient interface to transform modify the
		/// vector's elements with a predefined function, such as the mathematical
		/// functions from <see cref="T:Extreme.Mathematics.Elementary"/>, or
		/// a user-defined function.
		/// </remarks>
		/// <example>
		/// <code language="CS">
		/// vector.ApplyInPlace(Elementary.Sin);
		/// vector.ApplyInPlace((c) => new Complex(c.Magnitude * 2, Math.PI/2));
		/// </code>
		/// <code language="VB">
		/// vector.ApplyInPlace(AddressOf Elementary.Sin)
		/// vector.ApplyInPlace(Function(c) new Complex(c.Magnitude * 2, Math.PI/2)
		/// </code>
		/// </example>
		public override ComplexVector ApplyInPlace(Func<DoubleComplex, DoubleComplex> function)
		{
			if (object.ReferenceEquals(function, null))
				throw new ArgumentNullException("function");
			int index = storage.Offset;
			for (int i = 0; i < this.length; i++, index += storage.Stride)
				this.storage.Values[index] = function(storage.Values[index]);
			return this;
		}

		/// <summary>
		/// Creates a complex vector from polar coordinates.
		/// </summary>
		/// <param name="amplitude">The vector of component magnitudes.</param>
		/// <param name="phase">The vector of component phases.</param>
		/// <returns>The complex vector with absolute values and phases
		/// specified by the two vector arguments.</returns>
		/// <exception cref="ArgumentNullException">
		/// <paramref name="amplitude"/> or <paramref name="phase"/> is <b>null</b>.
		/// </exception>
		/// <exception cref="DimensionMismatchException">
		/// <paramref name="amplitude"/> and <paramref name="phase"/> are
		/// not of equal length.
		/// </exception>
		/// <remarks>
		/// The two arguments must have the same length. The absolute value
		/// of the result is determined by the corresponding element of
		/// <paramref name="amplitude"/>, and the angular coordinate is
		/// determined by the corresponding element of <paramref name="phase"/>.
		/// </remarks>
		public static ComplexDenseVector FromPolar(Vector amplitude, Vector phase)
		{
			if (object.ReferenceEquals(amplitude, null))
				throw new ArgumentNullException("amplitude");
			if (object.ReferenceEquals(phase, null))
				throw new ArgumentNullException("phase");
			if (amplitude.Length != phase.Length)
				throw new DimensionMismatchException(DimensionType.Length, "amplitude",
					DimensionType.Length, "phase");

			DoubleComplex[] componentArray = new DoubleComplex[amplitude.Length];
			for (int i = 0; i < componentArray.Length; i++)
				componentArray[i] = DoubleComplex.FromPolar(amplitude.GetValue(i),
					phase.GetValue(i));
			return new ComplexDenseVector(componentArray.Length, componentArray, true);
		}

		/// <summary>
		/// Exchanges the elements of the two specified vectors.
		/// </summary>
		public static void Swap(ComplexDenseVector vector1, ComplexDenseVector vector2)
		{
			if (object.ReferenceEquals(vector1, null))
				throw new ArgumentNullException("vector1");
			if (object.ReferenceEquals(vector2, null))
				throw new ArgumentNullException("vector2");
			if (vector2.length != vector1.length)
				throw new DimensionMismatchException(DimensionType.Length, "vector1",
					DimensionType.Length, "vector2");

			// Both vectors are passed in BLAS layout, and the elements are exchanged in place in
			// their backing arrays.
			CoreImplementations.LinearAlgebra.Swap(vector1.length, vector1.BlasStorage,
				vector2.BlasStorage);
		}
		#endregion

		#region Overridden methods: Equals(), GetHashCode()

		/// <summary>
		/// Determines whether the specified <see cref="T:System.Object"/> is equal to the 
		/// current <see cref="T:System.Object"/>.
		/// </summary>
		/// <param name="obj">The <see cref="T:System.Object"/> to compare with 
		/// the current <see cref="T:System.Object"/>.</param>
		/// <returns>
		/// <b>true</b> if the specified <see cref="T:System.Object"/> is equal to the 
		/// current <see cref="T:System.Object"/>; otherwise, <b>false</b>.
		/// </returns>
		/// <overloads>Determines whether the specified object is equal to the current object.</overloads>
		public override bool Equals(object obj)
		{
			if (object.ReferenceEquals(obj, null))
				return false;
			// Non-dense vectors fall back to the base comparison. Dense vectors are compared
			// element by element and follow each vector's own offset and stride, so two views with
			// different layouts can still be equal.
			ComplexDenseVector u = obj as ComplexDenseVector;
			if (object.ReferenceEquals(u, null))
				return base.Equals(obj);

			if (object.ReferenceEquals(this, obj))
				return true;
			// Vectors of different lengths are never equal, so the element loop is not run.
			if (this.length != u.length)
				return false;

			int index = this.storage.Offset;
			int uIndex = u.storage.Offset;
			for (int i = 0; i < this.length; i++)
			{
				if (this.storage.Values[index] != u.storage.Values[uIndex])
					return false;
				index += this.storage.Stride;
				uIndex += u.storage.Stride;
			}
			return true;
		}

		/// <summary>
		/// Serves as a hash function for a particular type.
		/// </summary>
		/// <returns>
		/// A hash code for the current <see cref="T:System.Object"/>.
		/// </returns>
		public override int GetHashCode()
		{
			return base.GetHashCode();
		}
		#endregion

		#region IClonable Members

		object ICloneable.Clone()
		{
			return this.Clone();
		}
		#endregion

		#region Clone methods

		/// <summary>
		/// Returns a clone of the vector.
		/// </summary>
		public override ComplexVector Clone(CloningMethod method)
		{
			// The clone is always dense and compact with unit stride, whatever the layout of this
			// vector.
			ComplexDenseVector clone = new ComplexDenseVector(this.length);
			CoreImplementations.LinearAlgebra.Copy(this.length,
				this.storage, clone.storage);
			return clone;
		}
		#endregion

		#region IEnumerable Members

		/// <summary>
		/// Returns an enumerator that iterates through the collection.
		/// </summary>
		/// <returns>
		/// A <see cref="T:System.Collections.Generic.IEnumerator`1"/> that can be used to iterate
		/// through the collection.
		/// </returns>
		public override IEnumerator<DoubleComplex> GetEnumerator()
		{
			// Elements are read lazily, so writes made during enumeration show up in values not
			// yet yielded.
			for (int i = 0; i < this.length; i++)
				yield return this.storage.Values[storage.Offset + this.storage.Stride * i];
		}
		#endregion

		#region Internal properties

		internal ArraySlice<DoubleComplex> Storage
		{
			get { return this.storage; }
			// The setter replaces the view wholesale. A new slice must cover the current length,
			// because the length is not checked again here.
			set { this.storage = value; }
		}

		internal ArraySlice<DoubleComplex> BlasStorage
		{
			// This is the slice in the form expected by the BLAS-style kernels, which for a
			// negative stride may locate the start differently from Offset.
			get { return this.storage.AsBlasStorage(length); }
		}
		#endregion

		#region Public properties

		/// <summary>
		/// Gets the one-dimensional array containing the vector's components.
		/// </summary>
		/// <remarks>
		/// <para>The vector's components are stored in one-dimensional array in a way
		/// that is compatible with the BLAS and LAPACK interfaces.</para>
		/// <para>The returned array reflects the actual layout of the vector's internal components,
		/// and does therefore not always correspond to an array representing the mathematical
		/// vector.</para>
		/// <para>The <see cref="StorageOffset"/> and <see cref="StorageIncrement"/>
		/// properties can be used to determine which elements belong to the mathematical vector
		/// in this array.</para>
		/// </remarks>
		internal Array1D<DoubleComplex> Data
		{
			// The elements from the first one on, for the contiguous vectors the decompositions
			// (DenseComplexCholeskyDecomposition) solve in place.
			get { return new Array1D<DoubleComplex>(storage.Values, storage.Offset); }
			set { storage = new ArraySlice<DoubleComplex>(value.Values, value.Offset, 1); }
		}

		public DoubleComplex[] StorageArray
		{
			// This is the live backing array, not a copy. It may be longer than the vector and
			// include elements that belong to other views.
			get { return storage.Values; }
		}

		/// <summary>
		/// Gets the offset from the lower boundary of <see cref="StorageArray"/>
		/// to the first defined element of the vector.
		/// </summary>
		public int StorageOffset
		{
			get
			{
				// With a negative stride, the logical first element sits at the high end of the
				// array. The lowest array position the vector touches is Offset + (length - 1) *
				// Stride. For example, offset 9, stride -3 and length 4 give 0.
				return this.storage.Stride >= 0 ?
					this.storage.Offset : this.storage.Offset + (this.length - 1) * this.storage.Stride;
			}
		}

		/// <summary>
		/// Gets the increment, i.e. the number of elements between two
		/// consecutive defined elements in <see cref="StorageArray"/>.
		/// </summary>
		public int StorageIncrement
		{
			get { return this.storage.Stride; }
		}
		#endregion

		#region ISerializable Members

		/// <summary>
		/// Populates a <see cref="SerializationInfo"/> with the data
		/// needed to serialize the target object.
		/// </summary>
		/// <param name="info">The <see cref="SerializationInfo"/> to populate with data.</param>
		/// <param name="context">The destination for this serialization</param>
		/// <exception cref="ArgumentNullException"><paramref name="info"/> is <b>null</b>.</exception>
		[System.Security.Permissions.SecurityPermissionAttribute(System.Security.Permissions.SecurityAction.LinkDemand,
			Flags = System.Security.Permissions.SecurityPermissionFlag.SerializationFormatter)]
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			if (object.ReferenceEquals(info, null))
				throw new ArgumentNullException("info");

			// Get base class members
			base.GetObjectData(info, context);

			// Only the logical elements are written, in order. Strided or offset storage is
			// therefore serialized as a compact array, and views of a shared array become
			// independent after a round trip.
			DoubleComplex[] array = this.ToArray();
			info.AddValue("values", array, array.GetType());
		}

		#endregion
	}
}
