using System;

namespace Extreme.Mathematics.LinearAlgebra.Complex
{
    /// <summary>
    /// A vector of complex numbers whose elements all have the same value, which cannot be
    /// changed.
    /// </summary>
    [Serializable]
    public sealed class ComplexConstantVector : ComplexVector
    {
        private readonly DoubleComplex value;

        public ComplexConstantVector(int length, DoubleComplex value)
            : base(length)
        {
            this.value = value;
            Attributes = ArrayAttributes.None.WithIntent(Intent.ReadOnly);
        }

        public override DoubleComplex GetValue(int index)
        {
            return value;
        }

        public override void SetValue(DoubleComplex value, int index)
        {
            throw new ComponentReadOnlyException();
        }

        public override bool IsElementWritable(int index)
        {
            return false;
        }

        public override DoubleComplex GetSum()
        {
            return value * length;
        }
    }
}
