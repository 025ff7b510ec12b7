/*
 * The pairwise version of the delegate-based aggregator. Elements at the same position in two
 * vectors or sequences are fed together into a struct pair accumulator, and a delegate converts
 * its intermediate value into the result. When missing values are checked, a pair is dropped
 * whenever either member is missing. The three-parameter subclass uses an identity conversion with
 * a shared instance, and Aggregator2Accumulator wraps the same accumulator-plus-delegate pair for
 * incremental use.
 */
using System;
using System.Collections.Generic;

namespace Extreme {
	internal class DelegateAggregator2<T1, T2, T3, T4> : Collections.Aggregator2<T1, T2> where T4 : struct, Collections.IAccumulator2<T1, T3> {
		
private T4 _accumulator;

		
private Func<T3, T2> _vectorToScalar;

		

public DelegateAggregator2(Func<T3, T2> vectorToScalar) {
 _accumulator = new T4();
 _vectorToScalar = vectorToScalar;
}

		

public override bool TryGetAccumulator(
			bool canRemove,
			out Collections.IAccumulator2<T1, T2> accumulator) {
 accumulator = new Aggregator2Accumulator<T1, T2, T3, T4>(
				_vectorToScalar);
 return true;
}

		#region Methods

		public override bool TryAggregate(
			Mathematics.Generic.Vector<T1> values1, Mathematics.Generic.Vector<T1> values2, out T2 result) {
 // The range length comes from values1 only, so values2 must have at least as many elements.
 return TryAggregate(values1, values2, 0, values1.Length - 1, out result);
}

		
public override bool TryAggregate(System.Collections.Generic.IEnumerable<T1> values1, System.Collections.Generic.IEnumerable<T1> values2, bool checkForMissingValues, out T2 result) {
 _accumulator.Reset();
 // Missing values are compared only when the caller asks for it and T1 has a missing-value
 // representation; otherwise every pair is added.
 if (checkForMissingValues && Mathematics.ElementType<T1>.HasMissingValueRepresentation) {
 T1 missingValue = Mathematics.ElementType<T1>.MissingValue;
 var e2 = values2.GetEnumerator();
 // The values1 sequence drives the loop, and the second enumerator advances once per element so
 // the two stay in step.
 foreach (var v1 in values1) {
 e2.MoveNext();
 var v2 = e2.Current;
 // object.Equals is used because T1 is unconstrained, so the == operator is not available.
 if (object.Equals(missingValue, v1))
						continue;
 if (object.Equals(missingValue, v2))
						continue;
 _accumulator.Add(v1, v2);
}
}
 else {
 var e2 = values2.GetEnumerator();
 foreach (var v1 in values1) {
 var ignore = e2.MoveNext();
 var v2 = e2.Current;
 _accumulator.Add(v1, v2);
}
}
 result = _vectorToScalar(_accumulator.CurrentValue);
 return _accumulator.HasValue;
}

		
public override bool TryAggregate(
			Mathematics.Generic.Vector<T1> values1, Mathematics.Generic.Vector<T1> values2, Collections.Array1D<int> indexes, int length, out T2 result) {
 _accumulator.Reset();
 // Check if there are any missing values to deal with
			if (values1.Attributes.CheckForMissingValues || values2.Attributes.CheckForMissingValues) {
 for (int i = 0; i < length; i++) {
 int index = indexes[i];
 // Ignore missing values
					if (!values1.IsMissing(index)) {
 if (values2.IsMissing(index))
							continue;
 _accumulator.Add(values1.GetValue(index), values2.GetValue(index));
}
}
}
 else {
 for (int i = 0; i < length; i++) {
 int index = indexes[i];
 _accumulator.Add(values1.GetValue(index), values2.GetValue(index));
}
}
 // The result is set even when nothing was added; the return value says whether it is meaningful.
 result = _vectorToScalar(_accumulator.CurrentValue);
 return _accumulator.HasValue;
}

		
public override bool TryAggregate(
			Mathematics.Generic.Vector<T1> values1, Mathematics.Generic.Vector<T1> values2, int startIndex, int endIndex, out T2 result) {
 // Reset accumulations
			_accumulator.Reset();
 // Check if there are any missing values to deal with
			if (values1.Attributes.CheckForMissingValues || values2.Attributes.CheckForMissingValues) {
 for (int i = startIndex; i <= endIndex; i++) {
 // Ignore missing values
					if (!values1.IsMissing(i)) {
 if (values2.IsMissing(i))
							continue;
 _accumulator.Add(values1.GetValue(i), values2.GetValue(i));
}
}
}
 else {
 for (int i = startIndex; i <= endIndex; i++) {
 _accumulator.Add(values1.GetValue(i), values2.GetValue(i));

				}
}
 result = _vectorToScalar(_accumulator.CurrentValue);
 return _accumulator.HasValue;
}

		#endregion // Methods
	}

	internal partial class DelegateAggregator2<T1, T2, T3>
		: DelegateAggregator2<T1, T2, T2, T3> where T3 : struct, Collections.IAccumulator2<T1, T2> {
		
private bool _isAlreadyResult;
		public static readonly DelegateAggregator2<T1, T2, T3> Instance
			= new DelegateAggregator2<T1, T2, T3>();

		public DelegateAggregator2()
			: this(Transform) {
}

		public DelegateAggregator2(Func<T2, T2> vectorToScalar)
			: base(vectorToScalar) {
 _isAlreadyResult = false;
}
		
public override bool TryGetAccumulator(
			bool canRemove,
			out Collections.IAccumulator2<T1, T2> accumulator) {
 if (_isAlreadyResult) {
 accumulator = new T3();
 return true;
}
 else
				return base.TryGetAccumulator(canRemove, out accumulator);
}
		
/// <summary>
/// This is an identity conversion, so the pair accumulator's CurrentValue is returned as is.
/// </summary>
static T2 Transform(T2 value) {
 return value;
}
	}

	/// <summary>
	/// Implements both the one-type and two-type pair interfaces. CurrentValue applies the delegate
	/// on every read rather than storing the converted value.
	/// </summary>
	internal struct Aggregator2Accumulator<T1, T2, T3, T4>
		: Collections.IAccumulator2<T1, T2>, Collections.IAccumulator2<T1, T1, T2>
		where T4 : struct, Collections.IAccumulator2<T1, T3> {
		
private T4 _accumulator;

		
private Func<T3, T2> _vectorToScalar;

		
public Aggregator2Accumulator(Func<T3, T2> vectorToScalar) {
 _vectorToScalar = vectorToScalar;
 _accumulator = new T4();
}
		
public void Reset() {
 _accumulator.Reset();
}
		
public T2 CurrentValue {
 get { return _vectorToScalar(_accumulator.CurrentValue); }
}
		
public void Add(T1 value1, T1 value2) {
 _accumulator.Add(value1, value2);
}
		
public void Remove(T1 value1, T1 value2) {
 _accumulator.Remove(value1, value2);
}
		
public bool HasValue {
 get { return _accumulator.HasValue; }
}
	}
}
