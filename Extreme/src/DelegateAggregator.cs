/*
 * Builds aggregators from a struct accumulator plus a conversion delegate. The generic class feeds
 * vector elements into its accumulator, skipping missing ones when the vector's attributes ask for
 * that. It then passes the accumulator's intermediate value through the delegate to get the
 * result. The three-parameter subclass uses an identity conversion and offers a shared instance.
 * AccumulatorAdapter packages the same accumulator-plus-delegate pair for incremental use.
 */
using System;
using System.Collections.Generic;

namespace Extreme {
	internal class DelegateAggregator<T1, T2, T3, T4> : Collections.Aggregator<T1, T2> where T4 : struct, Collections.IAccumulator<T1, T3> {
		
/// <summary>
/// Every TryAggregate call reuses this field after resetting it first, so its contents between
/// calls carry no meaning.
/// </summary>
private T4 _accumulator;

		
private Func<T3, T2> _vectorToScalar;

		

public DelegateAggregator(Func<T3, T2> vectorToScalar) {
 _accumulator = new T4();
 _vectorToScalar = vectorToScalar;
}

		

public override bool TryGetAccumulator(
			bool canRemove,
			out Collections.IAccumulator<T1, T2> accumulator) {
 // The canRemove argument is not consulted; each call hands out a fresh adapter with its own
 // accumulator state.
 accumulator = new AccumulatorAdapter<T1, T2, T3, T4>(
				_vectorToScalar);
 return true;
}

		#region Methods

		#region Applying the aggregator

		public override bool TryAggregate(
			Mathematics.Generic.Vector<T1> values, out T2 result) {
 // Treats the whole vector as an inclusive range. An empty vector gives endIndex -1, so nothing is
 // added and the return value comes from HasValue.
 return TryAggregate(values, 0, values.Length - 1, out result);
}

		
public override bool TryAggregate(
			Mathematics.Generic.Vector<T1> values, Collections.Array1D<int> indexes, int length, out T2 result) {
 _accumulator.Reset();
 // Check if there are any missing values to deal with
			if (values.Attributes.CheckForMissingValues) {
 // Only the first length entries of indexes are read; for example, indexes {4,1,7,9} with length 3
 // adds elements 4, 1 and 7.
 for (int i = 0; i < length; i++) {
 int index = indexes[i];
 // Ignore missing values
					if (!values.IsMissing(index)) {
 _accumulator.Add(values.GetValue(index));
}
}
}
 else {
 for (int i = 0; i < length; i++) {
 int index = indexes[i];
 _accumulator.Add(values.GetValue(index));
}
}
 // The result is set even when nothing was added, so callers should rely on the return value.
 result = _vectorToScalar(_accumulator.CurrentValue);
 return _accumulator.HasValue;
}

		
public override bool TryAggregate(
			Mathematics.Generic.Vector<T1> values, int startIndex, int endIndex, out T2 result) {
 // Reset accumulations
			_accumulator.Reset();
 // Check if there are any missing values to deal with
			var attributes = values.Attributes;
 if (attributes.CheckForMissingValues) {
 // Both bounds are inclusive; for example, startIndex 2 and endIndex 4 adds elements 2, 3 and 4.
 for (int i = startIndex; i <= endIndex; i++) {
 // Ignore missing values
					if (!values.IsMissing(i)) {
 _accumulator.Add(values.GetValue(i));
}
}
}
 else {
 for (int i = startIndex; i <= endIndex; i++) {
 _accumulator.Add(values.GetValue(i));
}
}
 result = _vectorToScalar(_accumulator.CurrentValue);
 return _accumulator.HasValue;
}

		#endregion

		
public override Mathematics.Generic.Vector<T2> AggregateInto(Mathematics.Generic.Vector<T1> values, int[] levels, Mathematics.Generic.Vector<T2> result) {
 // For each level, create an empty accumulator
			var accumulators = new T4[result.Length];
 // Check if there are any missing values to deal with
			var attributes = values.Attributes;

			// Loop over the data, add values to the appropriate accumulators.
			if (attributes.CheckForMissingValues) {
 for (int i = 0; i < levels.Length; i++) {
 // Ignore missing values
					if (!values.IsMissing(i)) {
 // The levels array is indexed in step with values, so element i goes to group levels[i].
 int level = levels[i];
 accumulators[level].Add(values.GetValue(i));
}
}
}
 else {
 for (int i = 0; i < levels.Length; i++) {
 int level = levels[i];
 accumulators[level].Add(values.GetValue(i));
}
}
 // Put the accumulated values in the result
			for (int i = 0; i < result.Length; i++)
				result.SetValue(_vectorToScalar(accumulators[i].CurrentValue), i);
 return result;
}

		#endregion // Methods
	}

	internal partial class DelegateAggregator<T1, T2, T3>
		: DelegateAggregator<T1, T2, T2, T3> where T3 : struct, Collections.IAccumulator<T1, T2> {
		
private bool _isAlreadyResult;
		public static readonly DelegateAggregator<T1, T2, T3> Instance
			= new DelegateAggregator<T1, T2, T3>();

		public DelegateAggregator()
			: this(Transform) {
}

		public DelegateAggregator(Func<T2, T2> vectorToScalar)
			: base(vectorToScalar) {
 _isAlreadyResult = false;
}
		
public override bool TryGetAccumulator(
			bool canRemove,
			out Collections.IAccumulator<T1, T2> accumulator) {
 if (_isAlreadyResult) {
 accumulator = new T3();
 return true;
}
 else
				return base.TryGetAccumulator(canRemove, out accumulator);
}
		
/// <summary>
/// This is an identity conversion, so the accumulator's CurrentValue is already the result.
/// </summary>
static T2 Transform(T2 value) {
 return value;
}
	}

	internal struct AccumulatorAdapter<T1, T2, C, D>
		: Collections.IAccumulator<T1, T2>
		where D : struct, Collections.IAccumulator<T1, C> {
		
private D _accumulator;

		
private Func<C, T2> _vectorToScalar;

		
public AccumulatorAdapter(Func<C, T2> vectorToScalar) {
 _accumulator = new D();
 _vectorToScalar = vectorToScalar;
}
		
public void Reset() {
 _accumulator.Reset();
}
		
public T2 CurrentValue {
 get { return _vectorToScalar(_accumulator.CurrentValue); }
}
		
public void Add(T1 value) {
 _accumulator.Add(value);
}
		
public void Remove(T1 value) {
 _accumulator.Remove(value);
}
		
public bool HasValue {
 get { return _accumulator.HasValue; }
}
	}
}
