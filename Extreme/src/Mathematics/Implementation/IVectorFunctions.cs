namespace Extreme.Mathematics.Implementation
{
    /// <summary>
    /// Element-wise functions on arrays of type TArray holding elements of type T, with lengths of
    /// type TIndex.
    /// </summary>
    public interface IArrayFunctions<T, TIndex, TArray> : IImplementation
    {
        void SetValue(TIndex length, T value, TArray operand);
        T Sum(TIndex length, TArray operand);
        void Add(TIndex length, TArray operand, T value, TArray result);
        void SubtractFrom(TIndex length, T value, TArray operand, TArray result);
        void Multiply(TIndex length, TArray first, TArray second, TArray result);
        void Divide(TIndex length, T value, TArray operand, TArray result);
        void Divide(TIndex length, TArray first, TArray second, TArray result);
        void Abs(TIndex length, TArray operand, TArray result);
        void Ceiling(TIndex length, TArray operand, TArray result);
        void Floor(TIndex length, TArray operand, TArray result);
        void Exp(TIndex length, TArray operand, TArray result);
        void Log(TIndex length, TArray operand, TArray result);
        void Sqrt(TIndex length, TArray operand, TArray result);
        void Sin(TIndex length, TArray operand, TArray result);
        void Cos(TIndex length, TArray operand, TArray result);
        void Tan(TIndex length, TArray operand, TArray result);
        void Asin(TIndex length, TArray operand, TArray result);
        void Acos(TIndex length, TArray operand, TArray result);
        void Atan(TIndex length, TArray operand, TArray result);
        void Sinh(TIndex length, TArray operand, TArray result);
        void Cosh(TIndex length, TArray operand, TArray result);
        void Tanh(TIndex length, TArray operand, TArray result);
        void Asinh(TIndex length, TArray operand, TArray result);
        void Acosh(TIndex length, TArray operand, TArray result);
        void Atanh(TIndex length, TArray operand, TArray result);
    }

    /// <summary>
    /// Element-wise functions on vector storage.
    /// </summary>
    public interface IVectorFunctions<T> : IArrayFunctions<T, int, Extreme.Collections.ArraySlice<T>>
    {
    }
}
