#region Using directives

using System;
using System.Collections;
using System.Collections.Generic;
using System.Runtime.Serialization;
using System.Security.Permissions;
using Extreme.Mathematics.LinearAlgebra;

#endregion

namespace Extreme.Mathematics.Generic.LinearAlgebra
{
    /// <summary>
    /// Represents a complex vector that uses a real vector for the real part and
    /// optionally another real vector for the imaginary part.
    /// </summary>
    [Serializable]
    public sealed class ComposedComplexVector<T>
        : Vector<Complex<T>>, IEnumerable, ICloneable, ISerializable
    {
        #region Instance fields

        /// <summary>
        /// Holds the real components, and the Length of this vector is taken from it.
        /// </summary>
        private Vector<T> re;
        /// <summary>
        /// Null means the vector is real: every imaginary component reads as zero and a non-real
        /// value cannot be stored.
        /// </summary>
        private Vector<T> im;

        #endregion

        #region Constructors

        /// <summary>
        /// Deserialization constructor. The keys read here must match those written by
        /// GetObjectData.
        /// </summary>
        private ComposedComplexVector(
            SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            // Make sure we are passed a valid argument
            if (Object.ReferenceEquals(info, null))
                throw new ArgumentNullException("info");

            // The imaginary part may come back null, because GetObjectData writes the field even
            // when it is absent.
            re = (Vector<T>)info.GetValue("realPart", typeof(Vector<T>));
            im = (Vector<T>)info.GetValue("imaginaryPart", typeof(Vector<T>));
        }

        /// <summary>
        /// Creates a new composed complex vector from a real vector storing
        /// the real part and an optional real vector storing the imaginary part.
        /// </summary>
        /// <param name="realPart">
        /// A vector that contains the real components of the created vector.
        /// </param>
        /// <param name="imaginaryPart">
        /// A vector that contains the imaginary components of the created vector.
        /// </param>
        /// <remarks>
        /// If specified, the real and imaginary parts must have the same length.
        /// If <paramref name="imaginaryPart"/> is a null reference (<b>Nothing</b>
        /// in Visual Basic), the resulting vector will be a real vector.
        /// When the imaginary part is missing in this way, attempts to
        /// set elements to values that are not real will fail with a
        /// <see cref="ComponentReadOnlyException"/>.
        /// </remarks>
        public ComposedComplexVector(Vector<T> realPart, Vector<T> imaginaryPart)
            : base(0)
        {
            // Validate we are given proper arguments
            if (Object.ReferenceEquals(realPart, null))
                throw new ArgumentNullException("realPart");

            // The length check applies only when an imaginary part is given. With a null imaginary
            // part there is nothing to compare against.
            if (!Object.ReferenceEquals(imaginaryPart, null))
            {
                // Equal lengths are required because GetValue and SetValue index both parts with
                // the same index.
                if (realPart.Length != imaginaryPart.Length)
                    throw new DimensionMismatchException(
                        DimensionType.Length, "realPart", "imaginaryPart");
            }

            // Initialize the matrix
            re = realPart;
            // Both parts are stored by reference, not copied, so later changes to the caller's
            // vectors show through this vector.
            im = imaginaryPart;

            // The base constructor is given length zero, and the real length is set here only once
            // the parts are known to agree.
            Length = realPart.Length;
        }

        #endregion

        #region Implicit conversions

        /// <summary>
        /// Converts a real vector into a complex vector, with an implicit cast.
        /// Changes to the elements of <paramref name="realPart"/> will be
        /// reflected in the created vector.
        /// </summary>
        /// <param name="realPart">
        /// The vector that contains the real part of the created vector.
        /// </param>
        /// <returns>
        /// A complex vector that represents the specified real vector.
        /// </returns>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="realPart"/> is a null reference (<b>Nothing</b>
        /// in Visual Basic .NET).
        /// </exception>
        public static implicit operator ComposedComplexVector<T>(Vector<T> realPart)
        {
            // The real vector is wrapped without copying, so the result stays tied to realPart and
            // rejects non-real values.
            return new ComposedComplexVector<T>(realPart, null);
        }

        #endregion

        #region Public properties

        /// <summary>
        /// Gets a value indicating whether the element at the specified
        /// index can be written.
        /// </summary>
        /// <param name="index">
        /// The index of the element whose writability is queried.
        /// </param>
        /// <returns>
        /// <b>true</b> if the element at index <paramref name="index"/>
        /// is writable; otherwise, <b>false</b>.
        /// </returns>
        /// <remarks>
        /// The element is writable if it is writable in the real part and,
        /// if present, in the imaginary part.
        /// </remarks>
        public override bool IsElementWritable(int index)
        {
            // An absent imaginary part places no restriction, so only the real part decides
            // writability in that case.
            return re.IsElementWritable(index) &&
                (Object.ReferenceEquals(im, null) || im.IsElementWritable(index));
        }

        #endregion

        #region Internal protected methods

        /// <summary>
        /// Tries to make this vector writable.
        /// </summary>
        /// <returns>
        /// <b>true</b> if all elements of this vector are now writable; otherwise,
        /// <b>false</b>.
        /// </returns>
        /// <remarks>
        /// <para>
        /// If the <see cref="VectorAttributes.IsReadOnly"/> attribute is set,
        /// this method returns <b>false</b>.
        /// </para>
        /// <para>
        /// Otherwise, a part of this vector that cannot be made writable is
        /// replaced by a writable copy.
        /// </para>
        /// </remarks>
        public override bool TryEnsureWritable()
        {
            // A read-only vector is never made writable, even when both parts could be.
            if (Attributes.IsReadOnly)
                return false;

            // Check that the real part is writable
            if (!re.TryEnsureWritable())
                re = re.Clone(CloningMethod.AllElementsWritable);

            // A part that cannot be made writable in place is replaced by a writable clone, which
            // detaches this vector from the caller's vector for that part.
            if (im != null)
                if (!im.TryEnsureWritable())
                    im = im.Clone(CloningMethod.AllElementsWritable);

            // Reaches true for every vector that is not read-only, because any part that fails is
            // replaced by a clone.
            return true;
        }

        /// <summary>
        /// Tries to make a range of elements of this vector writable.
        /// </summary>
        /// <param name="startIndex">The start index.</param>
        /// <param name="endIndex">The end index.</param>
        /// <returns>
        /// <b>true</b> if all elements of this vector are now writable; otherwise,
        /// <b>false</b>.
        /// </returns>
        /// <remarks>
        /// <para>
        /// If the <see cref="VectorAttributes.IsReadOnly"/> attribute is set,
        /// this method returns <b>false</b>.
        /// </para>
        /// <para>
        /// Otherwise, a part of this vector that cannot be made writable is
        /// replaced by a writable copy.
        /// </para>
        /// </remarks>
        public override bool TryEnsureWritable(int startIndex, int endIndex)
        {
            // A read-only vector is never made writable, even when both parts could be.
            if (Attributes.IsReadOnly)
                return false;

            // Check that the real part is writable
            if (!re.TryEnsureWritable(startIndex, endIndex))
                re = re.Clone(CloningMethod.AllElementsWritable);

            // When a range cannot be made writable, the whole part is cloned, not only the range.
            if (im != null)
                if (!im.TryEnsureWritable(startIndex, endIndex))
                    im = im.Clone(CloningMethod.AllElementsWritable);

            // Reaches true for every vector that is not read-only, because any part that fails is
            // replaced by a clone.
            return true;
        }


        /// <summary>
        /// Tries to make the element at the specified index writable.
        /// </summary>
        /// <returns>
        /// <b>true</b> if element with the specified index is now writable;
        /// otherwise, <b>false</b>.
        /// </returns>
        /// <remarks>
        /// <para>
        /// If the <see cref="VectorAttributes.IsReadOnly"/> attribute is set,
        /// this method returns <b>false</b>.
        /// </para>
        /// <para>
        /// Otherwise, a part of this vector whose element at <paramref name="index"/>
        /// cannot be made writable is replaced by a writable copy.
        /// </para>
        /// </remarks>
        /// <param name="index">The index of the element to make writable.</param>
        public override bool TryEnsureWritable(int index)
        {
            // A read-only vector is never made writable, even when both parts could be.
            if (Attributes.IsReadOnly)
                return false;

            // Check that the real part is writable
            if (!re.TryEnsureWritable(index))
                re = re.Clone(CloningMethod.AllElementsWritable);

            // When a single element cannot be made writable, the whole part is cloned, not only
            // that element.
            if (im != null)
                if (!im.TryEnsureWritable(index))
                    im = im.Clone(CloningMethod.AllElementsWritable);

            // Reaches true for every vector that is not read-only, because any part that fails is
            // replaced by a clone.
            return true;
        }

        #endregion

        #region GetValue method

        /// <summary>
        /// Returns the element at the specified index.
        /// </summary>
        /// <param name="index">
        /// The index of the element whose value is retrieved.
        /// </param>
        public override Complex<T> GetValue(Int32 index)
        {
            // See if we just use an embedded real vector
            if (Object.ReferenceEquals(im, null))
                return new Complex<T>(re.GetValue(index));

            // Both parts are read at the same index, which relies on the equal-length rule set in
            // the constructor.
            return new Complex<T>(re.GetValue(index), im.GetValue(index));
        }

        #endregion

        #region SetValue methods

        /// <summary>
        /// Sets the element at the specified index to the specified value.
        /// </summary>
        /// <param name="value">
        /// The value of the element at the specified index.
        /// </param>
        /// <param name="index">
        /// The index of the element whose value is set.
        /// </param>
        /// <exception cref="ComponentReadOnlyException">
        /// Setting the value of elements in this vector is not possible,
        /// either because the vector as a whole is read-only (meaning that
        /// the <see cref="VectorAttributes.IsReadOnly"/> attribute is set),
        /// or because the element at <paramref name="index"/> is a read-only
        /// element.
        /// </exception>
        public override void SetValue(Complex<T> value, Int32 index)
        {
            // If we only have a real vector, and the value is complex,
            // we will fail
            if (Object.ReferenceEquals(im, null))
            {
                // With no imaginary storage only real values can be held. For example, 3+0i is
                // accepted and 3+1i throws.
                if (!value.IsReal)
                    throw new ComponentReadOnlyException();

                // Only the real part is written, since the imaginary component is implicitly zero.
                re.SetValue(value.Re, index);
            }
            else
            {
                // The real part is written before the imaginary part. If the imaginary write
                // throws, the real part has already changed.
                re.SetValue(value.Re, index);
                // This write may throw after the real part was updated, leaving the element half
                // set.
                im.SetValue(value.Im, index);
            }
        }

        #endregion

        #region CloneData method

        /// <summary>
        /// Clones the internal data of this instance.
        /// </summary>
        /// <remarks>
        /// This method should be called from constructors of derived classes to
        /// ensure that data vectors are not shared between instances. Copies of data
        /// vector are usually made when creating views into existing vectors, when
        /// calculating factorizations and when cloning existing vectors.
        /// </remarks>
        public override void CloneData()
        {
            // Each part manages its own data copy, and this vector keeps the same part references.
            re.CloneData();

            // If the imaginary vector is present, we need to clone it too
            if (!Object.ReferenceEquals(im, null))
                im.CloneData();
        }

        #endregion

        #region SetValue

        /// <summary>
        /// Sets all elements in this vector to the specified value.
        /// </summary>
        /// <param name="value">
        /// The value that will be assigned to all elements in the
        /// vector.
        /// </param>
        /// <returns>
        /// This vector.
        /// </returns>
        /// <exception cref="ComponentReadOnlyException">
        /// Setting the value of elements in this vector is not possible,
        /// either because the vector as a whole is read-only (meaning that
        /// the <see cref="VectorAttributes.IsReadOnly"/> attribute is set),
        /// or because one or more elements in the vector are read-only.
        /// </exception>
        /// <remarks>
        /// If any of the vector's elements are read-only, the result of this
        /// method is undefined.
        /// </remarks>
        public override Vector<Complex<T>> SetValue(Complex<T> value)
        {
            // See if we have a complex vector
            if (Object.ReferenceEquals(im, null))
            {
                // A non-real fill value is rejected before any element is changed.
                if (!value.IsReal)
                    throw new ComponentReadOnlyException();

                // Only the real part is filled, since the imaginary component is implicitly zero.
                re.SetValue(value.Re);
            }
            else
            {
                // The real part is filled before the imaginary part, so a failure in the imaginary
                // part leaves the real part already changed.
                re.SetValue(value.Re);
                // This fill may throw after the real part was already filled.
                im.SetValue(value.Im);
            }

            // Returns this vector so that calls can be chained.
            return this;
        }

        #endregion

        #region GetRealPart method

        /// <summary>
        /// Gets the real part of this instance.
        /// </summary>
        /// <remarks>
        /// This method returns a reference to the real part vector, not a copy.
        /// It is therefore a very fast operation. If you need an isolated copy of
        /// the real part, use the <see cref="Vector{T}.Clone()"/> method to obtain
        /// a standalone copy.
        /// </remarks>
        public Vector<T> GetRealPart()
        {
            // Writes to the returned vector change this vector.
            return re;
        }
        #endregion

        #region GetImaginaryPart method

        /// <summary>
        /// Gets the imaginary part of this instance.
        /// </summary>
        /// <remarks>
        /// <para>
        /// This method returns a reference to the imaginary part vector, not a copy.
        /// It is therefore a very fast operation. If you need an isolated copy of
        /// the imaginary part, use the <see cref="Vector{T}.Clone()"/> method to obtain
        /// a standalone copy.
        /// </para>
        /// <para>
        /// If this complex vector internally is a real vector, this method will return
        /// a zero-filled real vector of the same length.
        /// </para>
        /// </remarks>
        public Vector<T> GetImaginaryPart()
        {
            // A new zero vector is created on each call. Writing to it does not affect this
            // vector, and it does not become the stored imaginary part.
            if (Object.ReferenceEquals(im, null))
                return Vector<T>.CreateConstant(Length, Operations<T>.Zero);

            // The stored imaginary vector itself is returned, so writes to it change this vector.
            return im; 
        }
        #endregion

        #region ConjugateInPlace method

        /// <summary>
        /// Conjugates this instance in place.
        /// </summary>
        /// <returns>
        /// This instance.
        /// </returns>
        /// <remarks>
        /// This method changes only the imaginary part of this vector. If the
        /// vector is actually a real vector, this method does nothing.
        /// </remarks>
        public override Vector<Complex<T>> ConjugateInPlace()
        {
            // A real vector is its own conjugate, so nothing changes when there is no imaginary
            // part.
            if (!Object.ReferenceEquals(im, null))
                im.MultiplyInPlace(Operations<T>.MinusOne);

            return this;
        }
        #endregion

        #region MultiplyInPlace(factor)

        /// <summary>
        /// Multiplies this instance in-place by a scalar.
        /// </summary>
        /// <param name="factor">
        /// The multiplicative factor by which the elements of this
        /// instance are multiplied.
        /// </param>
        /// <returns>
        /// This instance.
        /// </returns>
        /// <exception cref="ComponentReadOnlyException">
        /// If this instance is read-only, an exception is thrown.
        /// </exception>
        /// <remarks>
        /// <para>
        /// This method multiplies all elements in this vector and overwrites
        /// the old values of the vector's elements with the new values.
        /// </para>
        /// <para>
        /// If the <paramref name="factor"/> is a real value, this method just
        /// multiplies the internal real vector and, if present, the internal
        /// imaginary vector by the factor.
        /// </para>
        /// </remarks>
        public override Vector<Complex<T>> MultiplyInPlace(Complex<T> factor)
        {
            // See if the factor is a real value, in which case we might
            // benefit from just multiplying the real part in the embedded
            // real vector
            if (factor.IsReal)
            {
                // A real factor scales each part independently, so neither part needs to be
                // combined with the other.
                re.MultiplyInPlace(factor.Re);

                // A real vector stays real after scaling by a real factor.
                if (!Object.ReferenceEquals(im, null))
                    im.MultiplyInPlace(factor.Re);

                // The general complex path is skipped for real factors.
                return this;
            }

            // A non-real factor mixes the real and imaginary parts, so the element-wise base
            // implementation is used.
            return base.MultiplyInPlace(factor);
        }
        #endregion



        #region Min/max element

        /// <summary>
        /// Returns the index of the element with the maximum absolute value.
        /// </summary>
        /// <returns>
        /// The index of the element in this vector with the largest absolute
        /// value.
        /// </returns>
        /// <remarks>
        /// If there is no embedded imaginary vector (all zeros), this method will
        /// use the <see cref="Vector{T}.AbsoluteMaxIndex"/> method of the real vector.
        /// Otherwise it uses the same method of the vector base class.
        /// </remarks>
        public override Int32 AbsoluteMaxIndex()
        {
            // With no imaginary part, the absolute value of each element is the absolute value of
            // its real part, so the real vector's search gives the same index.
            if (Object.ReferenceEquals(im, null))
                return re.AbsoluteMaxIndex();

            // With an imaginary part present, magnitudes depend on both parts, so the base
            // implementation is used.
            return base.AbsoluteMaxIndex();
        }

        /// <summary>
        /// Returns the index of the element with the minimum absolute value.
        /// </summary>
        /// <returns>
        /// The index of the element in this vector with the smallest absolute
        /// value.
        /// </returns>
        /// <remarks>
        /// If there is no embedded imaginary vector (all zeros), this method will
        /// use the <see cref="Vector{T}.AbsoluteMinIndex"/> method of the real vector.
        /// Otherwise it uses the same method of the vector base class.
        /// </remarks>
        public override Int32 AbsoluteMinIndex()
        {
            // With no imaginary part, the absolute value of each element is the absolute value of
            // its real part, so the real vector's search gives the same index.
            if (Object.ReferenceEquals(im, null))
                return re.AbsoluteMinIndex();

            // With an imaginary part present, magnitudes depend on both parts, so the base
            // implementation is used.
            return base.AbsoluteMinIndex();
        }
        #endregion

        #region GetSubvector method

        /// <summary>
        /// Returns a range of elements in this instance.
        /// </summary>
        /// <param name="startIndex">
        /// The index of the first element in this vector that will
        /// be included in the returned subvector.
        /// </param>
        /// <param name="endIndex">
        /// The index of the element one position past the last element
        /// in this vector that will be included in the returned subvector.
        /// </param>
        /// <param name="stride">
        /// An increment by which the next element in the returned
        /// subvector will be taken from this instance &#8211; 1 meaning consecutive
        /// elements.
        /// </param>
        /// <param name="intent">
        /// An <see cref="Intent"/> object indicating the intended use of the
        /// returned vector.
        /// </param>
        public override Vector<Complex<T>> GetSubvector(
            Int32 startIndex, Int32 endIndex, Int32 stride,
            Intent intent)
        {
            // Validate parameters
            if (startIndex < 0 || startIndex > Length)
                throw new ArgumentOutOfRangeException("startIndex");

            // endIndex may equal Length, because it is exclusive. For example, startIndex 0 and
            // endIndex Length give the whole range.
            if (endIndex > Length || endIndex < 0)
                throw new ArgumentOutOfRangeException("endIndex");


            // The subvector keeps the same real-only form as this vector.
            if (Object.ReferenceEquals(im, null))
                return new ComposedComplexVector<T>(
                    re.GetSubvector(startIndex, endIndex, stride, intent), null);

            // The same start, end and stride are applied to both parts, so the resulting parts
            // have equal lengths.
            return new ComposedComplexVector<T>(
                re.GetSubvector(startIndex, endIndex, stride, intent),
                im.GetSubvector(startIndex, endIndex, stride, intent));
        }
        #endregion

        #region ICloneable Members

        /// <summary>
        /// Explicit ICloneable implementation that forwards to the public Clone.
        /// </summary>
        Object System.ICloneable.Clone()
        {
            // This runs the base Clone overload, which may dispatch to Clone(CloningMethod) below.
            return Clone();
        }

        #endregion

        #region Clone

        /// <summary>
        /// Returns a copy of this vector.
        /// </summary>
        /// <param name="method">
        /// A member of the <see cref="CloningMethod"/> enumeration that specifies how the
        /// clone operation is performed.
        /// </param>
        /// <returns>
        /// A instance whose elements have the same values as this instance.
        /// </returns>
        /// <remarks>
        /// The real part and, if present, the imaginary part are each cloned
        /// into the new vector.
        /// </remarks>
        public override Vector<Complex<T>> Clone(CloningMethod method)
        {
            // method is passed on, so each part is cloned in the requested way.
            if (Object.ReferenceEquals(im, null))
                return new ComposedComplexVector<T>(re.Clone(method), null);

            // Cloning both parts means the copy shares no part vectors with this vector.
            return new ComposedComplexVector<T>(re.Clone(method), im.Clone(method));
        }

        #endregion

        #region GetObjectData
        /// <summary>
        /// Adds extension-specific serialization data to the
        /// passed object.
        /// </summary>
        /// <param name="info">
        /// The <see cref="SerializationInfo"/> that will be extended.
        /// </param>
        /// <param name="context">
        /// The <see cref="StreamingContext"/> for serialization.
        /// </param>
        [SecurityPermission(SecurityAction.LinkDemand, SerializationFormatter = true)]
        public override void GetObjectData(SerializationInfo info,
            StreamingContext context)
        {
            // Fail if we are passed a null argument
            if (Object.ReferenceEquals(info, null))
                throw new ArgumentNullException("info");

            // Provide the default serializations
            base.GetObjectData(info, context);

            // Provide the extended serializations
            info.AddValue("realPart", re, typeof(Vector<T>));
            // Null is written when there is no imaginary part, and the deserialization constructor
            // reads it back as null.
            info.AddValue("imaginaryPart", im, typeof(Vector<T>));
        }
        #endregion
    }
}
