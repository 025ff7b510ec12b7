/*
 * Presents a real vector and an optional imaginary vector as one complex vector, reading and
 * writing both parts at the same index. A null imaginary part stands for zeros: writes must then
 * have a zero imaginary component, GetImaginaryPart returns a constant zero vector, and the norm
 * and extreme-value queries go to the real part alone. Scaling by a real factor and conjugation
 * modify the parts themselves and return this instance. Subvectors and clones wrap the results of
 * the same call on each part, and an implicit conversion wraps a plain real vector.
 */
using System;
using System.Data;
using System.Runtime.Serialization;
using System.Security.Permissions;

using Extreme.Mathematics;
using Extreme.Mathematics.Generic;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme.Mathematics.LinearAlgebra.Complex
{
	/// <summary>
	/// Represents a vector that is composed of a real and an imaginar part.
	/// </summary>
	[Serializable]
	public sealed class ComposedComplexVector : ComplexVector, ISerializable, ICloneable
	{
		private Vector re;
		/// <summary>
		/// Optional imaginary part; null means every imaginary component is zero.
		/// </summary>
		private Vector im;

		private ComposedComplexVector(
			SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			if (object.ReferenceEquals(info, null))
				throw new ArgumentNullException("info");

			this.re = (Vector)info.GetValue("realPart", typeof(Vector));
			this.im = (Vector)info.GetValue("imaginaryPart", typeof(Vector));
		}

		/// <summary>
		/// Initializes a new instance from a given real and imaginary
		/// vector.
		/// </summary>
		/// <param name="realPart">The real part of the new vector.</param>
		/// <param name="imaginaryPart">The imaginary part of the new vector.</param>
		/// <exception cref="ArgumentNullException"><paramref name="realPart"/>
		/// is a null reference.
		/// </exception>
		/// <exception cref="DimensionMismatchException">
		/// <para><paramref name="realPart"/> and <paramref name="imaginaryPart"/>
		/// differ is the length.
		/// </para>
		/// </exception>
		public ComposedComplexVector(Vector realPart, Vector imaginaryPart)
			: base(0)
		{
			if (object.ReferenceEquals(realPart, null))
				throw new ArgumentNullException("realPart");

			// Lengths are compared only when an imaginary part is given, and a mismatch is
			// reported through ThrowHelper.
			if (!object.ReferenceEquals(imaginaryPart, null))
			{
				if (realPart.Length != imaginaryPart.Length)
					ThrowHelper.ThrowDimensionMismatch(
						"realPart", "imaginaryPart");
			}

			this.re = realPart;
			this.im = imaginaryPart;

			// The base constructor got length 0, so the real part's length is used instead.
			this.length = realPart.length;
		}

		/// <summary>
		/// Creates a complex vector from a given real part vector. The imaginary
		/// part is implicitly assumed to be zero.
		/// </summary>
		/// <param name="realPart">The vector representing the real part.</param>
		public static implicit operator ComposedComplexVector(Vector realPart)
		{
			// The conversion keeps the real vector itself, so writes through the composed vector
			// reach it.
			return new ComposedComplexVector(realPart, (Vector)null);
		}

		#region Public Properties

		public override bool IsElementWritable(int index)
		{
			return re.IsElementWritable(index) && (object.ReferenceEquals(im, null)
				|| im.IsElementWritable(index));
		}
		#endregion

		#region Public Methods
		public override DoubleComplex GetValue(int index)
		{
			if (object.ReferenceEquals(im, null))
				return new DoubleComplex(re.GetValue(index));
			else
				return new DoubleComplex(re.GetValue(index), im.GetValue(index));
		}
		public override void SetValue(DoubleComplex value, int index)
		{
			if (object.ReferenceEquals(im, null))
			{
				// As in the matrix version, a real-only vector accepts 2 + 0i but throws for 2 +
				// 1i.
				if (value.Im != 0)
					throw new ComponentReadOnlyException();
				re.SetValue(value.Re, index);
			}
			else
			{
				re.SetValue(value.Re, index);
				im.SetValue(value.Im, index);
			}
		}

		public override void CloneData()
		{
			re.CloneData();
			if (!object.ReferenceEquals(im, null))
				im.CloneData();
		}

		public override ComplexVector SetValue(DoubleComplex value)
		{
			if (object.ReferenceEquals(im, null))
			{
				if ((value.Im != 0.0))
					throw new ComponentReadOnlyException();

				// These single-argument overloads set the whole part to the matching component.
				re.SetValue(value.Re);
			}
			else
			{
				re.SetValue(value.Re);
				im.SetValue(value.Im);
			}

			return this;
		}

		public override Vector GetRealPart()
		{
			return re;
		}
		public override Vector GetImaginaryPart()
		{
			if (object.ReferenceEquals(im, null))
				return Vector.CreateConstant(this.length, 0);
			else
				return im;
		}
		#region Mathematical operations
		public override ComplexVector ToConjugate()
		{
			// Conjugation negates the imaginary part in place and returns this instance; a
			// real-only vector is already its own conjugate.
			if (!object.ReferenceEquals(im, null))
				im.MultiplyInPlace(-1);

			return this;
		}
		public override ComplexVector Multiply(DoubleComplex factor)
		{
			// A real factor scales both parts in place; a factor with a nonzero imaginary
			// component mixes the parts and is left to the base implementation.
			if (factor.IsReal)
			{
				re.MultiplyInPlace(factor.Re);
				if (!object.ReferenceEquals(im, null))
					im.MultiplyInPlace(factor.Re);

				return this;
			}
			else
				return base.Multiply(factor);
		}

		public override double OneNorm()
		{
			// With no imaginary part each element's magnitude is the absolute value of its real
			// part, so this and the extreme-value queries below give the real vector's answer.
			if (object.ReferenceEquals(im, null))
				return re.OneNorm();
			else
				return base.OneNorm();
		}
		public override double AbsoluteMax()
		{
			if (object.ReferenceEquals(im, null))
				return re.AbsoluteMax();
			else
				return base.AbsoluteMax();
		}
		public override double AbsoluteMin()
		{
			if (object.ReferenceEquals(im, null))
				return re.AbsoluteMin();
			else
				return base.AbsoluteMin();
		}
		public override int AbsoluteMaxIndex()
		{
			if (object.ReferenceEquals(im, null))
				return re.AbsoluteMaxIndex();
			else
				return base.AbsoluteMaxIndex();
		}
		public override int AbsoluteMinIndex()
		{
			if (object.ReferenceEquals(im, null))
				return re.AbsoluteMinIndex();
			else
				return base.AbsoluteMinIndex();
		}

		#endregion

		public override ComplexVector GetSubvector(
			int startIndex, int endIndex, int stride)
		{
			if (startIndex < 0 || startIndex > this.length)
				throw new ArgumentOutOfRangeException("startIndex");
			if (endIndex > this.length || endIndex < 0)
				throw new ArgumentOutOfRangeException("endIndex");

			// Both parts receive the same start, end and stride so that the subvector's components
			// stay paired.
			if (object.ReferenceEquals(im, null))
				return new ComposedComplexVector(
					re.GetSubvector(startIndex, endIndex, stride),
					(Vector)null);
			else
				return new ComposedComplexVector(
					re.GetSubvector(startIndex, endIndex, stride),
					im.GetSubvector(startIndex, endIndex, stride));
		}
		#endregion

		#region ICloneable Members
		object ICloneable.Clone()
		{
			return Clone();
		}
		#endregion

		public override ComplexVector Clone(CloningMethod method)
		{
			// Each present part is cloned with its own Clone and wrapped in a new composed vector.
			if (object.ReferenceEquals(im, null))
				return new ComposedComplexVector(
					re.Clone(), (Vector)null);
			else
				return new ComposedComplexVector(
					re.Clone(), im.Clone());
		}

		[SecurityPermission(SecurityAction.LinkDemand, SerializationFormatter=true)]
		public override void GetObjectData(
			SerializationInfo info, StreamingContext context)
		{
			if (object.ReferenceEquals(info, null))
				throw new ArgumentNullException("info");

			base.GetObjectData(info, context);

			// Uses the same keys that the private serialization constructor reads back.
			info.AddValue("realPart", re, typeof(Vector));
			info.AddValue("imaginaryPart", im, typeof(Vector));
		}
	}

}
