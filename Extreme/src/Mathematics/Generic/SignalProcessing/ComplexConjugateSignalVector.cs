/*
 * Holds a complex vector with conjugate symmetry by storing only elements 0 through halfLength,
 * which is Length / 2. Every later element is read as the conjugate of the element at Length minus
 * its index. Writes, mapping and in-place multiplication all act on the stored values, so the
 * mirrored half follows without storage of its own. The vector reports itself writable unless its
 * attributes mark it read-only.
 */
using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic.LinearAlgebra;


namespace Extreme.Mathematics.Generic.SignalProcessing
{
    /// <summary>
    /// Represents a one-dimensional complex conjugate signal vector.
    /// </summary>
    public sealed class ComplexConjugateSignalVector<TComplex> : Vector<TComplex>
    {
        #region Fields

        private ArraySlice<TComplex> values;

        /// <summary>
        /// Last stored index; a length of 8 gives 4 with five stored values, and a length of 7
        /// gives 3 with four.
        /// </summary>
        private int halfLength;

        #endregion

        #region Constructors

        /// <summary>
        /// Reads the stored values from the array starting at offset and stepping by stride, so
        /// that path must reach halfLength + 1 elements.
        /// </summary>
        internal ComplexConjugateSignalVector(int length, TComplex[] values, int offset, int stride)
            : base(length)
        {
            this.halfLength = length / 2;
            this.values = new ArraySlice<TComplex>(values, offset, stride);
        }

        internal ComplexConjugateSignalVector(int length, ArraySlice<TComplex> values)
            : base(length)
        {
            this.halfLength = length / 2;
            this.values = values;
        }

        /// <summary>
        /// Initializes a new instance of the
        /// <see cref="ComplexConjugateSignalVector{TComplex}"/> class.
        /// </summary>
        /// <param name="length">The length of the vector.</param>
        public ComplexConjugateSignalVector(int length)
            : base(length)
        {
            this.halfLength = length / 2;
            values = new ArraySlice<TComplex>(halfLength + 1);
        }

        internal ComplexConjugateSignalVector(int length, DenseVector<TComplex> values)
            : base(length)
        {
            this.halfLength = length / 2;
            this.values = values.Storage;
        }

        #endregion

        #region Properties

        internal ArraySlice<TComplex> Storage
        {
            get { return values; }
            set { values = value; }
        }

        #endregion

        #region Methods

        /// <summary>
        /// Any index that passes the range check counts as writable, because a write at a mirrored
        /// index goes to its stored partner.
        /// </summary>
        public override bool IsElementWritable(int index)
        {
            if (index < 0 || index > this.Length)
            {
                throw new ArgumentOutOfRangeException("index");
            }

            return true;
        }

        /// <summary>
        /// No copy is made to become writable; this overload and the two that follow depend only on
        /// the read-only attribute.
        /// </summary>
        public override bool TryEnsureWritable()
        {
            if (this.Attributes.IsReadOnly)
            {
                return false;
            }

            return true;
        }

        public override bool TryEnsureWritable(int startIndex, int endIndex)
        {
            if (this.Attributes.IsReadOnly)
            {
                return false;
            }

            return true;
        }

        public override bool TryEnsureWritable(int index)
        {
            if (this.Attributes.IsReadOnly)
            {
                return false;
            }

            return true;
        }

        public override TComplex GetValue(int index)
        {
            // For length 8, indices 0 to 4 are read from storage directly, and index 6 reads
            // conj(values[2]).
            if (index <= halfLength)
            {
                return values[index];
            }

            return Operations<TComplex>.Conjugate(
                values[this.Length - index]);
        }

        public override void SetValue(TComplex value, int index)
        {
            if (index <= halfLength)
            {
                values[index] = value;
            }
            else
            {
                // Storing the conjugate at Length - index makes GetValue(index) return value
                // afterwards, and it also changes the element at Length - index.
                values[this.Length - index] =
                    Operations<TComplex>.Conjugate(value);
            }
        }

        public override Vector<TComplex> MapInPlace(Func<TComplex, TComplex> function)
        {
            if (function == null)
            {
                throw new ArgumentNullException("function");
            }

            // The function runs over the halfLength + 1 stored values, so the mirrored elements change only
            // through their stored partners.
            for (int i = 0; i <= halfLength; i++)
            {
                values[i] = function(values[i]);
            }

            return this;
        }

        public override Vector<TComplex> ElementwiseMultiplyInPlace(Vector<TComplex> vector)
        {
            if (vector == null)
            {
                throw new ArgumentNullException("vector");
            }

            // A length mismatch throws ArgumentException. The other vector's elements after
            // halfLength are not used.
            if (this.Length != vector.Length)
            {
                throw new ArgumentException("vector");
            }


            // Uses the other vector's dense storage, passing halfLength + 1 as the count.
            CoreImplementations<TComplex>.VectorFunctions.Multiply(
                this.halfLength + 1, values, vector.AsDenseVector().Storage, values);

            return this;
        }

        public override Vector<TComplex> MultiplyInPlace(TComplex factor)
        {
            // Scales only the stored values; an empty vector is returned as it is.
            if (Length > 0)
            {
                CoreImplementations<TComplex>.LinearAlgebra.MultiplyInPlace(
                    this.halfLength + 1, factor, values);
            }

            return this;
        }

        #endregion
    }
}
