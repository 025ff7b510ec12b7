using System;
using Extreme.Collections;

namespace Extreme.Mathematics.LinearAlgebra
{
    /// <summary>
    /// A vector of real numbers whose elements are zero outside a band of indexes: element i of
    /// the band, startIndex &lt;= i &lt; endIndex, is values[offset + (i - startIndex) * stride].
    /// The constructor takes the last index of the band; the field endIndex is one past it.
    /// </summary>
    [Serializable]
    public sealed class BandVector : Vector
    {
        private ArraySlice<double> storage;
        internal readonly int startIndex;
        internal readonly int endIndex;

        /// <summary>
        /// A band vector over the given storage; <paramref name="endIndex"/> is inclusive. With
        /// <paramref name="shared"/> the array is used as it is, so writes through the vector
        /// show up in it; otherwise the band is copied.
        /// </summary>
        public BandVector(int length, int startIndex, int endIndex, double[] values, int offset, int stride, bool shared)
            : base(length)
        {
            if (startIndex < 0 || startIndex >= length)
                throw new ArgumentOutOfRangeException("startIndex");
            if (endIndex < startIndex || endIndex >= length)
                throw new ArgumentOutOfRangeException("endIndex");
            if (values == null)
                throw new ArgumentNullException("values");
            this.startIndex = startIndex;
            this.endIndex = endIndex + 1;
            storage = new ArraySlice<double>(values, offset, stride);
            if (!shared)
                CloneData();
        }

        /// <summary>
        /// The band elements as a slice of the storage array.
        /// </summary>
        public ArraySlice<double> Storage
        {
            get { return storage; }
        }

        public override double GetValue(int index)
        {
            if (index < startIndex || index >= endIndex)
                return 0.0;
            return storage.Values[storage.Offset + (index - startIndex) * storage.Stride];
        }

        /// <summary>
        /// Sets an element of the band; outside the band only zero can be written.
        /// </summary>
        public override void SetValue(double value, int index)
        {
            if (index < startIndex || index >= endIndex)
            {
                if (value != 0.0)
                    throw new ComponentReadOnlyException();
                return;
            }
            storage.Values[storage.Offset + (index - startIndex) * storage.Stride] = value;
        }

        public override bool IsElementWritable(int index)
        {
            return index >= startIndex && index < endIndex && !Attributes.IsReadOnly;
        }

        public override int NonzeroCount
        {
            get { return endIndex - startIndex; }
        }

        /// <summary>
        /// Copies the band to an array of its own.
        /// </summary>
        public override void CloneData()
        {
            var band = new double[endIndex - startIndex];
            for (int i = 0; i < band.Length; i++)
                band[i] = storage.Values[storage.Offset + i * storage.Stride];
            storage = new ArraySlice<double>(band);
        }
    }

    /// <summary>
    /// A band vector with a fixed one just before the band (<see cref="UnitPosition.Start"/>) or
    /// just after it (<see cref="UnitPosition.End"/>), such as a row of a unit-diagonal
    /// triangular matrix; elements outside the band and the unit are zero.
    /// </summary>
    internal sealed class UnitBandVector : Vector
    {
        private ArraySlice<double> storage;
        private readonly int startIndex;
        private readonly int endIndex;
        private readonly UnitPosition unit;

        /// <summary>
        /// <paramref name="startIndex"/> to <paramref name="endIndex"/> (inclusive) span the unit
        /// and the band: with the unit at the start, the band is startIndex + 1 .. endIndex and
        /// its first element is values[offset]. With <paramref name="shared"/> the array is used
        /// as it is; otherwise the band is copied.
        /// </summary>
        public UnitBandVector(int length, int startIndex, int endIndex, UnitPosition unit,
            double[] values, int offset, int stride, bool shared)
            : base(length)
        {
            this.startIndex = startIndex;
            this.endIndex = endIndex + 1;
            this.unit = unit;
            if (unit == UnitPosition.Start)
                ++this.startIndex;
            else if (unit == UnitPosition.End)
                --this.endIndex;
            storage = new ArraySlice<double>(values, offset, stride);
            if (!shared)
                CloneData();
        }

        public override double GetValue(int index)
        {
            if (unit == UnitPosition.Start && index == startIndex - 1)
                return 1.0;
            if (unit == UnitPosition.End && index == endIndex)
                return 1.0;
            if (index < startIndex || index >= endIndex)
                return 0.0;
            return storage.Values[storage.Offset + (index - startIndex) * storage.Stride];
        }

        /// <summary>
        /// Sets an element of the band; the unit and the zeros outside the band cannot be written.
        /// </summary>
        public override void SetValue(double value, int index)
        {
            if (index < startIndex || index >= endIndex)
                throw new ComponentReadOnlyException();
            storage.Values[storage.Offset + (index - startIndex) * storage.Stride] = value;
        }

        /// <summary>
        /// Copies the band to an array of its own.
        /// </summary>
        public override void CloneData()
        {
            var band = new double[Math.Max(endIndex - startIndex, 0)];
            for (int i = 0; i < band.Length; i++)
                band[i] = storage.Values[storage.Offset + i * storage.Stride];
            storage = new ArraySlice<double>(band);
        }
    }
}
