/*
 * Wraps a double-based accumulator so that it can take int, long, float or decimal inputs, both as
 * single values and as pairs. Each wrapper holds the inner accumulator as a struct field and
 * forwards Reset, Add, Remove, CurrentValue and HasValue to it. Only the inputs are converted; the
 * result type T1 passes through unchanged. Because the wrappers and their inner accumulators are
 * value types, copying a wrapper also copies the accumulated state.
 */
namespace Extreme {
	internal struct Int32ToDoubleAccumulator<T1, T2>
		: Collections.IAccumulator<int, T1>
		where T2 : struct, Collections.IAccumulator<double, T1> {
		
/// <summary>
/// This is a mutable struct field, so calls modify it in place; marking it readonly would make each
/// mutating call act on a copy instead.
/// </summary>
private T2 _accumulator;
		
public void Reset() {
 _accumulator.Reset();
}
		
public T1 CurrentValue {
 get { return _accumulator.CurrentValue; }
}
		
/// <summary>
/// An int converts implicitly and exactly to double, so no cast is needed.
/// </summary>
public void Add(int value) {
 _accumulator.Add(value);
}
		
public void Remove(int value) {
 _accumulator.Remove(value);
}
		
public bool HasValue {
 get { return _accumulator.HasValue; }
}
	}

	internal struct Int64ToDoubleAccumulator<T1, T2>
		: Collections.IAccumulator<long, T1>
		where T2 : struct, Collections.IAccumulator<double, T1> {
		
private T2 _accumulator;
		
public void Reset() {
 _accumulator.Reset();
}
		
public T1 CurrentValue {
 get { return _accumulator.CurrentValue; }
}
		
/// <summary>
/// A long converts implicitly to double, but magnitudes above 2^53 may be rounded; for example,
/// 9007199254740993 becomes 9007199254740992.
/// </summary>
public void Add(long value) {
 _accumulator.Add(value);
}
		
public void Remove(long value) {
 _accumulator.Remove(value);
}
		
public bool HasValue {
 get { return _accumulator.HasValue; }
}
	}

	internal struct SingleToDoubleAccumulator<T1, T2>
		: Collections.IAccumulator<float, T1>
		where T2 : struct, Collections.IAccumulator<double, T1> {
		
private T2 _accumulator;
		
public void Reset() {
 _accumulator.Reset();
}
		
public T1 CurrentValue {
 get { return _accumulator.CurrentValue; }
}
		
/// <summary>
/// A float widens to double exactly.
/// </summary>
public void Add(float value) {
 _accumulator.Add(value);
}
		
public void Remove(float value) {
 _accumulator.Remove(value);
}
		
public bool HasValue {
 get { return _accumulator.HasValue; }
}
	}

	internal struct DecimalToDoubleAccumulator<T1, T2>
		: Collections.IAccumulator<decimal, T1>
		where T2 : struct, Collections.IAccumulator<double, T1> {
		
private T2 _accumulator;
		
public void Reset() {
 _accumulator.Reset();
}
		
public T1 CurrentValue {
 get { return _accumulator.CurrentValue; }
}
		
/// <summary>
/// Decimal has no implicit conversion to double, hence the explicit cast, which can round values
/// that have more significant digits than a double holds.
/// </summary>
public void Add(decimal value) {
 _accumulator.Add((double)value);
}
		
public void Remove(decimal value) {
 _accumulator.Remove((double)value);
}
		
public bool HasValue {
 get { return _accumulator.HasValue; }
}
	}

	/// <summary>
	/// This is the pairwise counterpart. It implements both the single-type and two-type pair
	/// interfaces so it fits either kind of caller, and it forwards each pair to a double pair
	/// accumulator.
	/// </summary>
	internal struct Int32ToDoubleAccumulator2<T1, T2>
		: Collections.IAccumulator2<int, T1>, Collections.IAccumulator2<int, int, T1>
		where T2 : struct, Collections.IAccumulator2<double, T1> {
		
private T2 _accumulator;
		
public void Reset() {
 _accumulator.Reset();
}
		
public T1 CurrentValue {
 get { return _accumulator.CurrentValue; }
}
		
public void Add(int value1, int value2) {
 _accumulator.Add(value1, value2);
}
		
public void Remove(int value1, int value2) {
 _accumulator.Remove(value1, value2);
}
		
public bool HasValue {
 get { return _accumulator.HasValue; }
}
	}

	internal struct Int64ToDoubleAccumulator2<T1, T2>
		: Collections.IAccumulator2<long, T1>, Collections.IAccumulator2<long, long, T1>
		where T2 : struct, Collections.IAccumulator2<double, T1> {
		
private T2 _accumulator;
		
public void Reset() {
 _accumulator.Reset();
}
		
public T1 CurrentValue {
 get { return _accumulator.CurrentValue; }
}
		
public void Add(long value1, long value2) {
 _accumulator.Add(value1, value2);
}
		
public void Remove(long value1, long value2) {
 _accumulator.Remove(value1, value2);
}
		
public bool HasValue {
 get { return _accumulator.HasValue; }
}
	}

	internal struct SingleToDoubleAccumulator2<T1, T2>
		: Collections.IAccumulator2<float, T1>, Collections.IAccumulator2<float, float, T1>
		where T2 : struct, Collections.IAccumulator2<double, T1> {
		
private T2 _accumulator;
		
public void Reset() {
 _accumulator.Reset();
}
		
public T1 CurrentValue {
 get { return _accumulator.CurrentValue; }
}
		
public void Add(float value1, float value2) {
 _accumulator.Add(value1, value2);
}
		
public void Remove(float value1, float value2) {
 _accumulator.Remove(value1, value2);
}
		
public bool HasValue {
 get { return _accumulator.HasValue; }
}
	}

	internal struct DecimalToDoubleAccumulator2<T1, T2>
		: Collections.IAccumulator2<decimal, T1>, Collections.IAccumulator2<decimal, decimal, T1>
		where T2 : struct, Collections.IAccumulator2<double, T1> {
		
private T2 _accumulator;
		
public void Reset() {
 _accumulator.Reset();
}
		
public T1 CurrentValue {
 get { return _accumulator.CurrentValue; }
}
		
/// <summary>
/// Both members of the pair are cast, because decimal needs an explicit conversion. Remove casts
/// the same way, so removed values match the doubles that were added.
/// </summary>
public void Add(decimal value1, decimal value2) {
 _accumulator.Add((double)value1, (double)value2);
}
		
public void Remove(decimal value1, decimal value2) {
 _accumulator.Remove((double)value1, (double)value2);
}
		
public bool HasValue {
 get { return _accumulator.HasValue; }
}
	}
}
