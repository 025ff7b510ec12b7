/*
 * Declares the internal enumerations, delegate and small interfaces that other code in the library
 * shares; nothing here holds state or runs logic. Most enums number their members from zero, so a
 * field left at its default takes the zero-valued member. The Flags enums give single options
 * distinct bits so they combine with a bitwise OR. The interfaces only fix member shapes.
 */
using System.Collections;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme;

/// <summary>
/// Maps a byte array and a position in it to a value of type A.
/// </summary>
internal delegate A BufferReader<A>(byte[] buffer, int position);
/// <summary>
/// Zero is None, so a field of this type that is never assigned reads as no decomposition.
/// </summary>
internal enum DecompositionKind:int {
	None = 0,
	LU = 1,
	Cholesky = 2,
	QR = 3
}
internal interface ITriangularDoubleStorage:IDoubleStorage {
    Extreme.Mathematics.MatrixTriangle Triangle { get; }
}

internal interface IMatrixDimensions {
	int RowCount { get; }
	int ColumnCount { get; }
}
internal enum MatrixShape:int {
	General = 0,
	Symmetric = 1,
	Triangular = 2,
	Diagonal = 3,
	Banded = 4
}
/// <summary>
/// Same member shape as IAccumulator&lt;A&gt; with A fixed to double.
/// </summary>
internal interface IDoubleAccumulator {
	void Accumulate(double[] values, double weight);
	double Evaluate(double[] values);
}
internal enum SolverStatus:int {
    NotStarted = 0,
    Running = 1,
    Converged = 2,
    Failed = 3,
}
/// <summary>
/// The combined members are bitwise unions of the single flags. For example, FirstAndThird is 1 | 4
/// = 5.
/// </summary>
[System.Flags]
internal enum ComponentFlags:int {
	None = 0,
	First = 1,
	Second = 2,
	Third = 4,
	FirstAndThird = 5,
	SecondAndThird = 6,
	/// <summary>
	/// Declared after FirstAndThird and SecondAndThird, so member order here does not follow
	/// numeric order; 3 is First | Second.
	/// </summary>
	FirstAndSecond = 3,
	/// <summary>
	/// All is First | Second | Third, which is 1 | 2 | 4.
	/// </summary>
	All = 7
}
[System.Flags]
internal enum AxisFlags:int {
	None = 0,
	Rows = 1,
	Columns = 2,
	/// <summary>
	/// Both is Rows | Columns, which is 1 | 2.
	/// </summary>
	Both = 3,
}
/// <summary>
/// Append, RemoveAt, Insert, Clone, both Select overloads, Reindex, Compact and Map each return an
/// IVectorCollection rather than void.
/// </summary>
internal interface IVectorCollection:System.Collections.Generic.IEnumerable<Extreme.Collections.IVector>,
    System.Collections.IEnumerable {
    IVectorCollection Append(Extreme.Collections.IVector vector);
    IVectorCollection RemoveAt(int index);
    IVectorCollection Clone();
    Extreme.Collections.IVector this[int index] { get; }
    IVectorCollection Insert(Extreme.Collections.IVector vector, int index);
    IVectorCollection Select(int start, int length, int stride);
    IVectorCollection Select(int[] indexes);
    Extreme.Mathematics.Generic.Matrix<A> ToMatrix<A>();
    IVectorCollection Reindex<A>(Extreme.Collections.IIndex oldIndex, Extreme.Collections.Index<A> newIndex);
    System.Type GetElementType();
    IVectorCollection Compact();
    IVectorCollection Map(System.Func<Extreme.Collections.IVector, Extreme.Collections.IVector> transform);
    Extreme.Mathematics.Generic.Vector<A> GetVector<A>(int index);
}

internal enum NormType:int {
    One = 0,
    Infinity = 1,
    Frobenius = 2
}

internal interface IValueHolder<A> {
	A Value { set; get; }
}
internal interface IEvaluatorFactory<A> {
	Evaluator<A> CreateEvaluator();
}
internal enum ScalingMode:int {
	None = 0,
	Rows = 1,
	Columns = 2
}
internal enum PivotingStrategy:int {
	None = 0,
	Partial = 1,
	Full = 2,
}
internal enum ValueKind:int {
	Empty = 0,
	Boolean = 1,
	Integer = 2,
	Real = 3,
	Text = 4
}
internal enum EndpointMode:int {
	Open = 0,
	Closed = 1,
	HalfOpen = 2,
}
internal enum ConvergenceState:int {
	NotConverged = 0,
	Converged = 1,
}
internal enum IterationPhase:int {
	Initialize = 0,
	Iterate = 1,
	Finalize = 2,
	Done = 3,
}
internal enum BoundaryKind:int {
	None = 0,
	Lower = 1,
	Upper = 2,
    /// <summary>
    /// Both is Lower | Upper, which is 1 | 2, even though this enum carries no Flags attribute.
    /// </summary>
    Both = 3,
}
internal interface IHasLength {
	int Length { get; }
}
internal enum StorageKind:int {
	Dense = 0,
	Band = 1,
	Packed = 2,
	Sparse = 3
}
internal enum DiagonalMode:int {
	NonUnit = 0,
	Unit = 1
}

/// <summary>
/// These values are distinct bits, so options combine with a bitwise OR. The value 2 has no member.
/// </summary>
[System.Flags]
internal enum OptionFlags:int {
	/// <summary>
	/// Default is the bit 1, not zero, so an OptionFlags value of 0 has no name, and Default can be
	/// set alongside other options, as in Default | Checked = 33.
	/// </summary>
	Default = 1,
	Parallel = 4,
	Managed = 8,
	Native = 16,
	Checked = 32
}
internal interface IComplexComponentExtractor<A> {
	/// <summary>
	/// Each member takes a vector of Complex&lt;A&gt; and returns a vector of A.
	/// </summary>
	Extreme.Mathematics.Generic.Vector<A> RealPart(Extreme.Mathematics.Generic.Vector<Extreme.Mathematics.Complex<A>> vector);
	Extreme.
    Mathematics
    .Generic.Vector<A> ImaginaryPart(Extreme.Mathematics.Generic.Vector<Extreme.Mathematics
    .Complex<A>> vector);
	Extreme.
    Mathematics
    .Generic.Vector<A> Magnitude(Extreme.Mathematics.Generic.Vector<Extreme.Mathematics
    .Complex<A>> vector);
	Extreme.
    Mathematics
    .Generic.Vector<A> Phase(Extreme.Mathematics.Generic.Vector<Extreme.Mathematics.Complex<
    A>> vector);
}
internal enum StorageOrder:int {
    /// <summary>
    /// ColumnMajor is 0, so an unassigned StorageOrder means column-major.
    /// </summary>
    ColumnMajor = 0,
    RowMajor = 1
}
internal enum SideMode:int {
    Left = 0,
    Right = 1
}
internal enum EigenvalueSelection:int {
    All = 0,
    Range = 1,
    Indices = 2,
    /// <summary>
    /// None is 3 rather than 0, so the default value of this type is All.
    /// </summary>
    None = 3
}
internal enum OperationKind:int {
	Add = 0,
	Subtract = 1,
	Multiply = 2,
	Divide = 3,
	Negate = 4
}
internal interface IAccumulator<A> {
	void Accumulate(A[] values, A weight);
	A Evaluate(A[] values);
}
internal enum ComparisonResult:int {
	/// <summary>
	/// These run 0, 1, 2 rather than the negative, zero and positive results of CompareTo, so a
	/// CompareTo result has to be mapped by its sign before it matches a member.
	/// </summary>
	Less = 0,
	Equal = 1,
	Greater = 2
}
internal enum SortDirection:int {
	Ascending = 0,
	Descending = 1
}
internal interface IDoubleArraySource {
	double[] ToArray();
}
