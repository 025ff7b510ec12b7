using System;
using System.Collections;
using System.Collections.Generic;

namespace Extreme.Statistics
{
    /// <summary>
    /// Represents a <strong>Variable</strong> in a data set.
    /// </summary>
    /// <remarks>
    /// <para>
    /// A <strong>Variable</strong> in a data set is a collection of values
    /// that represent a single statistical variable.
    /// </para>
    /// </remarks>
    /// <threadsafety static="true" instance="false" />
    [Serializable]
	public abstract class Variable
		: IList, ICollection, IComparer<int>
	{
		/// <summary>
		/// Defines the name given to the key variable in a
		/// data source where the key is not part of the
		/// set of data variables.
		/// </summary>
		/// <example>
		/// <para>The following code retrieves the value of the variable containing the
		/// record key.</para>
		/// <code>table.Variables[Variable.DefaultKeyName].ValueAt(rowIndex);</code>
		/// </example>
		public const string DefaultKeyName = "Key";

		/// <summary>
		/// Filter that holds the sorted permutation of all unfiltered indexes. It is null until
		/// Sort() has run, or after the sort order is reset or a re-sort is forced.
		/// </summary>
		Filter sortFilter;
		/// <summary>
		/// Filter assigned by the caller, kept apart from the sort filter so the two can be
		/// recombined whenever either one changes.
		/// </summary>
		Filter dataFilter;

		SortOrder sortOrder;

		/// <summary>
		/// Records whether sortFilter matches sortOrder (Sorted), holds the opposite order
		/// (ReverseSorted), or is stale (Unsorted).
		/// </summary>
		SortStatus sortStatus;

		string name;
		string description;
		string formatString;

		Aggregator aggregator;

		/// <summary>
		/// The VariableCollection this variable belongs to, if any.
		/// </summary>
		[NonSerialized]
		VariableCollection variableCollection;

		/// <summary>
		/// Filter that overrides the data filter and sort filter in variable collections.
		/// </summary>
		Filter filter;

		/// <summary>
		/// Indicates whether this variable can be added to/removed from a
		/// variable collection or data source.
		/// </summary>
		bool canAddRemove;

		#region BaseClass

		#region Abstract member definitions

		/// <summary>
		/// The number of missing values in this variable.
		/// </summary>
		/// <remarks>
		/// This information is available for all variables, and does not have to be
		/// computed every time.
		/// </remarks>
		public abstract int CountMissing { get; }

		/// <summary>
		/// The number of valid (non-missing) values in this variable.
		/// </summary>
		/// <remarks>
		/// This information is available for all variables, and does not have to be
		/// computed every time.
		/// </remarks>
		public abstract int CountValid { get; }

		/// <summary>
		/// The number of values in the unfiltered variable column.
		/// </summary>
		public abstract int UnfilteredLength { get; }

		/// <summary>
		/// Returns a a copy of this <strong>Variable</strong> with the
		/// same name and values.
		/// </summary>
		/// <remarks>
		/// <para>
		/// The <strong>Clone()</strong> method was added to the class to enable
		/// a "prototype" pattern: new instances are created by cloning an existing
		/// instance. In this way, the new object has the same property values as
		/// the old object.
		/// </para>
		/// <para>
		/// The clone copies all data of the original but not its relationship to
		/// the original variable collection it may be attached to.
		/// </para>
		/// </remarks>
		public abstract Variable Clone();

		/// <summary>
		/// Creates a new <strong>Variable</strong> based on the
		/// data in this variable and the given filter.
		/// </summary>
		/// <remarks>
		/// <para>
		/// The returned variable uses only those values for which the
		/// given filter is <b>true</b>, in the same order.
		/// </para>
		/// </remarks>
		public abstract Variable CreateView(Filter filter);

		/// <summary>
		/// Converts this <strong>Variable</strong> to a <see cref="CategoricalVariable"/>.
		/// </summary>
		/// <returns>A <see cref="CategoricalVariable"/> based on the values of this variable.</returns>
		public abstract CategoricalVariable ToCategoricalVariable();

		/// <summary>
		/// Gets or sets the value that represents a missing value in this variable.
		/// </summary>
		public abstract object MissingValue { get; set; }

		/// <summary>
		/// Returns whether the value at the specified index is missing.
		/// </summary>
		/// <param name="index">The index of the value.</param>
		/// <returns><strong>true</strong> if the value is missing; otherwise <strong>false</strong>.</returns>
		public abstract bool IsMissing(int index);

		/// <summary>
		/// Removes all values from this variable.
		/// </summary>
		public abstract void Clear();

		/// <summary>
		/// Inserts a value into this variable at the specified index.
		/// </summary>
		/// <param name="index">The index at which to insert the value.</param>
		/// <param name="value">The value to insert.</param>
		public abstract void Insert(int index, object value);

		/// <summary>
		/// Removes the value at the specified index from this variable.
		/// </summary>
		/// <param name="index">The index of the value to remove.</param>
		public abstract void RemoveAt(int index);

		#endregion // Abstract member definitions

		#region Unfiltered access methods

		/// <summary>
		/// Returns the value of this variable at the given index,
		/// ignoring the filter and ignoring the sort order.
		/// </summary>
		/// <remarks>
		/// <para>
		/// The value returned by this method does not respect any filter that may
		/// be set, or the current sort order. There no need to call this method for
		/// computations that do not depend on the order of the data, such as statistical computations.
		/// </para>
		/// </remarks>
		public abstract object GetValueUnfiltered(int index);

		/// <summary>
		/// Sets the value of this variable at the given index,
		/// ignoring the filter and ignoring the sort order.
		/// </summary>
		/// <remarks>
		/// <para>
		/// The index used by this method does not respect any filter that may
		/// be set, or the current sort order. There no need to call this method for
		/// computations that do not depend on the order of the data, such as statistical computations.
		/// </para>
		/// </remarks>
		public abstract void SetValueUnfiltered(object value, int index);

		#endregion // Unfiltered access methods

		#endregion // BaseClass

		#region Constructors

		/// <summary>
		/// Initializes a new instance of the <see cref="Variable"/> class with the
		/// given name.
		/// </summary>
		/// <param name="name">The name of the variable.</param>
		/// <remarks>
		/// <para>
		/// The value passed as the name can be an empty string or
		/// <strong>null</strong>.
		/// </para>
		/// </remarks>
		protected Variable(string name)
			: base()
		{
			// UnsetCollection runs before anything else so that canAddRemove starts out true. The
			// Filter and SortOrder setters throw while it is false.
			License.EnsureLicensed();
			UnsetCollection();
			this.name = name;
		}

		#endregion Constructors

		#region VariableCollection related methods

		/// <summary>
		/// Associates the variable with a variable collection.
		/// </summary>
		internal void SetCollection(VariableCollection value)
		{
			// A variable may belong to only one collection at a time. Assigning a second one
			// throws before any state changes.
			if (variableCollection != null)
				throw new InvalidOperationException(StringResources.GetString("varOneCollection"));
			variableCollection = value;
			// The collection's filter must be assigned while canAddRemove is still true, because
			// the Filter setter throws otherwise. Swapping this line with the next would make
			// every SetCollection call fail.
			Filter = variableCollection.Filter;
			// From here on, Filter, SortOrder and Sort() throw until UnsetCollection or
			// AllowAddRemove runs again.
			canAddRemove = false;
		}

		/// <summary>
		/// Disassociates the variable with a variable collection.
		/// </summary>
		/// <remarks>
		/// If the variable is not part of a collection, this method has no effect.
		/// </remarks>
		internal void UnsetCollection()
		{
			variableCollection = null;
			canAddRemove = true;
		}

		/// <summary>
		/// Gets a value indicating whether this variable can be added
		/// to or removed from a variable collection or data source.
		/// </summary>
		internal bool CanAddRemove
		{
			get { return canAddRemove; }
		}

		/// <summary>
		/// Allows the variable to be added to or removed from a
		/// variable collection or data source.
		/// </summary>
		internal void AllowAddRemove()
		{
			canAddRemove = true;
		}

		/// <summary>
		/// Prevents the variable to be added to or removed from a
		/// variable collection or data source.
		/// </summary>
		internal void PreventAddRemove()
		{
			canAddRemove = false;
		}

		internal static InvalidOperationException NotInCollectionError()
		{
			return new InvalidOperationException(StringResources.GetString("varNotInCollection"));
		}

		#endregion VariableCollection related methods

		#region ResetCalculations

		/// <summary>
		/// Resets all values that were cached to speed up calculation.
		/// </summary>
		/// <remarks>
		/// Derived classes should override this method and make sure that
		/// the original method is called as well. The first line of the override
		/// should be a call to the base method.
		/// </remarks>
		protected virtual void ResetCalculations()
		{
			// Every override must call this. Filter assignments call it too, so any change to the
			// data filter marks the sort as stale, and the next Sort() rebuilds the permutation
			// from scratch.
			sortStatus = SortStatus.Unsorted;
		}

		#endregion ResetCalculations

		#region Public properties

		/// <summary>
		/// Gets or sets the name of the variable.
		/// </summary>
		/// <remarks>
		/// <para>
		/// You can use any characters in selecting a name. However, it is recommended
		/// that you start the name with a letter or underscore character, and
		/// include only alphanumeric characters and/or underscores.
		/// </para>
		/// <para>The empty string and <strong>null</strong> are accepted
		/// names, but they are not recommended by the CLR specification.
		/// Either of these values may cause errors in programming languages that
		/// do not recognize fields with a zero-length name.</para>
		/// </remarks>
		public string Name
		{
			get { return name; }
			set { name = value; }
		}

		/// <summary>
		/// Gets or sets the description of the variable.
		/// </summary>
		/// <remarks>
		/// <para>
		/// The description can be any string, including <strong>null</strong>. It
		/// is not normally displayed by visual tools, but can be displayed in a tooltip,
		/// if desired.
		/// </para>
		/// </remarks>
		public string Description
		{
			get { return description; }
			set { description = value; }
		}

		/// <summary>
		/// Gets or sets the .NET format string for displaying the value
		/// of this <strong>Variable</strong>.
		/// </summary>
		/// <remarks>
		/// <para>
		/// The format string specifies the format that should be used when
		/// displaying the data value. For instance, a variable of type
		/// <strong>Int32</strong> with the format string <strong>N0</strong>
		/// is displayed with thousand separators and no decimal places.
		/// </para>
		/// <para>
		/// Display format codes are explained in the .Net Framework help. The
		/// Framework supports both Standard and Custom Format Strings.
		/// </para>
		/// </remarks>
		public string FormatString
		{
			get { return formatString; }
			set { formatString = value; }
		}

		/// <summary>
		/// Gets a reference to the <see cref="VariableCollection"/> that this variable
		/// belongs to.
		/// </summary>
		/// <remarks>
		/// <para>This property is <strong>null</strong> if the variable is not part
		/// of a <see cref="VariableCollection"/>.</para>
		/// </remarks>
		public VariableCollection VariableCollection
		{
			get { return variableCollection; }
		}

		/// <summary>
		/// Gets or sets the <see cref="Aggregator"/> that is used
		/// to summarize variables.
		/// </summary>
		/// <remarks>
		/// <para>
		/// Instances of <strong>Variable</strong> should always define
		/// a an aggregator.
		/// </para>
		/// </remarks>
		public Aggregator Aggregator
		{
			get { return aggregator; }
			set { aggregator = value; }
		}

		/// <summary>
		/// Gets or sets the filter for the current variable.
		/// </summary>
		/// <value>
		/// The current <see cref="Filter"/> for this <strong>Variable</strong>.
		/// </value>
		/// <remarks>
		/// <para>
		/// You can set or remove the filter by assigning a new <see cref="Filter"/> object
		/// or <strong>null</strong> (<strong>Nothing</strong> in Visual Basic) to this property.
		/// </para>
		/// <para>
		/// A <strong>Variable</strong> is filtered if it is associated with a
		/// <see cref="VariableCollection"/> with a filter, or if a
		/// <strong>Filter</strong> was explicitly assigned to the <strong>Variable</strong>.
		/// </para>
		/// <para>
		/// Returns <strong>null</strong> if no filter has been set, or the variable is not
		/// associated with a <see cref="VariableCollection"/> which has a filter.
		/// </para>
		/// </remarks>
		/// <seealso cref="IsSorted"/>
		/// <exception cref="System.ArgumentException">
		/// Attempting to set a <see cref="Filter"/>
		/// with a length different from the one of this <strong>Variable</strong>.
		/// </exception>
		public Filter Filter
		{
			get
			{
				return filter;
			}
			set
			{
				// A variable inside a collection takes its filter from the collection, so changing
				// it directly is refused.
				if (!CanAddRemove)
					throw NotInCollectionError();

				if (value == null)
				{
					// Clearing a filter that was never set is a no-op, and cached calculations are
					// kept.
					if (dataFilter == null) return;
					dataFilter = null;

					// When the data filter is removed, an up-to-date sort filter on its own still
					// gives the sorted order.
					if (sortStatus == SortStatus.Sorted)
						// Sorted. Just need to apply the sort filter.
						filter = sortFilter;
					else
						// No sort. Just use the data filter.
						filter = null;
					ResetCalculations();
					return;
				}
				else
				{
					// A data filter is defined over the unfiltered rows, so its length must equal
					// UnfilteredLength, not the filtered Length.
					if (value.Length != UnfilteredLength)
						throw new ArgumentException(StringResources.GetString("filterSameLength"));
				}

				// Save data filter
				dataFilter = value;

				// The sort filter is combined with the new data filter so that the selected rows
				// keep the sorted order.
				if (sortFilter != null)
					// Sorted
					filter = dataFilter.ApplySort(sortFilter);
				else
					// No sort, just use the data filter.
					filter = dataFilter;
				// Clear cached values, e.g. Min, Max, etc.
				ResetCalculations();
			}
		}

		/// <summary>
		/// Gets or sets the sort order of this <strong>Variable</strong>.
		/// </summary>
		/// <remarks>
		/// <para>
		/// When this property is set to a value other than <see cref="SortOrder.None"/>,
		/// the actual sorting of the data is done when the <see cref="Sort()"/> method is
		/// called.
		/// </para>
		/// <para>
		/// Variables can be sorted if their <see cref="IsSortable"/> property
		/// returns <strong>true</strong>. Only the built-in <see cref="Variable"/> types guarantee that
		/// they can be sorted by their value. User-defined <strong>Variable</strong>
		/// subclasses do not have to override the <see cref="Compare(Int32,Int32)"/>
		/// method.
		/// </para>
		/// <para>
		/// Sorting a variable only affects the <strong>Values</strong>, i.e. the actual
		/// data in the <strong>Variable</strong>. If this <strong>Variable</strong>
		/// belongs to a <see cref="VariableCollection"/>, the collection as a whole will not be sorted.
		/// </para>
		/// <para>
		/// To achieve that, you have to apply the sort filter to the <see cref="VariableCollection"/>:
		/// </para>
		/// <code lang="CS">
		/// variableCollection.Filter = myVariable.Filter;
		/// </code>
		/// <code lang="VB">
		/// variableCollection.Filter = myVariable.Filter
		/// </code>
		/// </remarks>
		/// <seealso cref="IsSorted"/>
		public SortOrder SortOrder
		{
			get { return sortOrder; }
			set
			{
				if (!CanAddRemove)
					throw NotInCollectionError();

				// Assigning the current order does nothing, so an existing valid sort is kept.
				if (value == sortOrder)
					return;

				if (value == SortOrder.None)
				{
					sortFilter = null;
					sortOrder = value;
					sortStatus = SortStatus.Unsorted;
				}
				else
				{
					// Only subclasses that report IsSortable, and so provide a working Compare,
					// can take an order other than None.
					if (!IsSortable)
						throw new InvalidOperationException(StringResources.GetString("varNotSortable"));
					// Switching directly between Ascending and Descending turns a Sorted state
					// into ReverseSorted and back. Sort() can then reverse the existing
					// permutation instead of comparing all values again.
					if (sortOrder != SortOrder.None)
					{
						if (sortStatus == SortStatus.Sorted)
							sortStatus = SortStatus.ReverseSorted;
						else if (sortStatus == SortStatus.ReverseSorted)
							sortStatus = SortStatus.Sorted;
						else
							sortStatus = SortStatus.Unsorted;
					}
					// An Unsorted status here means the old permutation does not fit the new
					// order. Dropping it forces Sort() to rebuild it.
					sortOrder = value;
					// If the sorted filter is currently set, force a re-sort
					if (sortStatus == SortStatus.Unsorted)
						sortFilter = null;
				}
			}
		}

		/// <summary>
		/// Gets a value indicating whether the data in this variable
		/// is sorted.
		/// </summary>
		/// <value>
		/// <se>true</se> if the data in this variable is sorted, otherwise
		/// <se>false</se>.
		/// </value>
		/// <remarks>
		/// <para>
		/// The values of a <see cref="Variable"/> are considered sorted if an
		/// active <see cref="Filter"/> puts them in a specific order.
		/// </para>
		/// </remarks>
		public bool IsSorted
		{
			// ReverseSorted counts as not sorted, because the permutation holds the opposite order
			// until Sort() reverses it.
			get { return sortStatus == SortStatus.Sorted; }
		}

		/// <summary>
		/// Sorts the data in this variable according to the current sort order.
		/// </summary>
		/// <remarks>
		/// <para>
		/// If the sort order is <see cref="SortOrder.None"/>,
		/// the sort order is set to <see cref="SortOrder.Ascending"/> and the
		/// data is sorted.
		/// </para>
		/// </remarks>
		public void Sort()
		{
			// A variable in a collection cannot be sorted on its own. The collection's filter
			// governs the order.
			if (!CanAddRemove)
				throw NotInCollectionError();

			if (sortOrder == SortOrder.None)
				// Default to ascending
				sortOrder = SortOrder.Ascending;

			// Sort() does real work only when the status is not already Sorted. Calling it
			// repeatedly is cheap.
			switch (sortStatus)
			{
				case SortStatus.Sorted:
					// Already sorted the right way
					return;
				// The permutation already exists in the opposite order. Reversing it in place is
				// O(n) and needs no comparisons.
				case SortStatus.ReverseSorted:
					// Already sorted, but the wrong way
					System.Array.Reverse(sortFilter.Indexes);
					sortStatus = SortStatus.Sorted;

					// The effective filter is rebuilt from the reversed permutation so that reads
					// see the new order at once.
					if (dataFilter == null)
						filter = sortFilter;
					else
						filter = dataFilter.ApplySort(sortFilter);
					break;
				default:
					// Not sorted
					int variableLength = UnfilteredLength;
					// This starts as the identity permutation 0..n-1, which Array.Sort reorders by
					// comparing the values at those indexes.
					int[] unsortedIndexes = new int[variableLength];
					for (int i = 0; i < unsortedIndexes.Length; i++)
						unsortedIndexes[i] = i;
					#region Set up and run the Sort
					// Example: values [30, 10, 20] sorted ascending give the indexes [1, 2, 0];
					// sorted descending they give [0, 2, 1].
					Array.Sort(unsortedIndexes, new VariableSorter(this, sortOrder));
					#endregion
					// Both lengths equal the unfiltered length because every row appears exactly
					// once in the permutation.
					sortFilter = new Filter(variableLength, variableLength, unsortedIndexes, true);
					sortStatus = SortStatus.Sorted;

					if (dataFilter == null)
						filter = sortFilter;
					else
						filter = dataFilter.ApplySort(sortFilter);
					break;
			}
		}

		/// <summary>
		/// Applies the specified sort order to this <strong>Variable</strong>
		/// and sorts the values.
		/// </summary>
		/// <remarks>
		/// <para>
		/// The <see cref="Sort()"/> method is merely a convenience for this method:
		/// </para>
		/// <code language="CS">
		/// variable.Sort();
		/// variable.Sort(SortOrder.Ascending);
		/// </code>
		/// </remarks>
		public void Sort(SortOrder sortOrder)
		{
			// Goes through the property so that its checks run: collection membership, IsSortable,
			// and clearing a stale permutation.
			this.SortOrder = sortOrder;
			Sort();
		}

		/// <summary>
		/// Aggregates the values in this variable, using the
		/// specified array as indexes in the aggregation groups.
		/// </summary>
		/// <remarks>
		/// This method is a shortcut for
		/// <c>Aggregate(indexes, Aggregator)</c>.
		/// </remarks>
		public Variable Aggregate(int[] indexes)
		{
			return Aggregate(indexes, Aggregator);
		}

		/// <summary>
		/// Aggregates the values in this variable, using the
		/// specified array as indexes in the aggregation groups.
		/// </summary>
		/// <param name="indexes">An array of indexes into the
		/// values of this variable. The index values must be between 0 and
		/// one less the <see cref="Length"/> of this variable.
		/// </param>
		/// <param name="aggregator">An <see cref="Aggregator"/> to be used
		/// for the aggregation.
		/// </param>
		/// <returns>
		///	A <see cref="Variable"/> object with
		/// the data values aggregated as described.
		/// </returns>
		/// <remarks>
		/// <para>When aggregating using a <strong>GroupBy</strong> clause,
		/// the resulting variable may be <c>null</c> if the aggregator does
		/// not return a value. In this case, the caller needs to check
		/// whether the result is <c>null</c> before adding to a collection.
		/// </para>
		/// </remarks>
		public Variable Aggregate(int[] indexes, Aggregator aggregator)
		{
			// Both arguments are checked here because the aggregator is dereferenced directly. The
			// one-argument overload passes the Aggregator property, which may be null.
			if (indexes == null)
				throw new ArgumentNullException("indexes");
			if (aggregator == null)
				throw new ArgumentNullException("aggregator");
			return aggregator.Apply(this, indexes);
		}

		/// <summary>
		/// Reverses the order of the values in this variable, or
		/// the order in which the values are currently presented.
		/// </summary>
		public void Reverse()
		{
			// The reversal goes through the Filter setter, so it throws while the variable belongs
			// to a collection. With no filter, a reversing filter is built over the current
			// Length.
			if (Filter == null)
				Filter = Filter.Reverse(Length);
			else
				Filter = Filter.GetReverse();
		}

		/// <summary>
		/// Gets the length of the variable.
		/// </summary>
		/// <remarks>
		/// <para>
		/// The length depends on any filters that may have been set.
		/// If a filter designates only some of the values for processing,
		/// the length is equal to the number of selected values. Otherwise,
		/// it is the same as <see cref="UnfilteredLength"/>.
		/// </para>
		/// </remarks>
		public int Length
		{
			get
			{
				// The field is tested and the property is read; both refer to the same filter.
				if (filter == null)
					return UnfilteredLength;
				else
					return Filter.FilteredLength;
			}
		}

		/// <summary>
		/// Creates a new <strong>Variable</strong> based on the
		/// data in this variable with the specified indexes.
		/// </summary>
		/// <param name="startIndex">The start index of the new variable.</param>
		/// <param name="endIndex">The upper bound of the indexes in the new variable</param>
		/// <returns>
		/// A new <see cref="Variable"/> object containing the selected data.
		/// </returns>
		/// <exception cref="System.ArgumentOutOfRangeException">
		/// <paramref name="startIndex"/> or <paramref name="endIndex"/> are not within
		/// the range of variable data.
		/// </exception>
		public Variable CreateSubset(int startIndex, int endIndex)
		{
			// startIndex may equal Length. Example: with Length 5, CreateSubset(2, 4) builds
			// Filter(5, 2, 5).
			if(startIndex < 0 || startIndex > Length)
				throw new ArgumentOutOfRangeException("startIndex");
			if (endIndex < 0 || endIndex > Length)
				throw new ArgumentOutOfRangeException("endIndex");
			// The subset is a view that is then cloned, so the result holds its own copy of the
			// data and has no link to this variable.
			return CreateSubset(new Filter(Length, startIndex, endIndex + 1));
		}

		/// <summary>
		/// Creates a <see cref="Variable"/> based on the selected data in this
		/// variable.
		/// </summary>
		/// <param name="filter">
		/// A <see cref="Filter"/> that defines the data to be selected.
		/// </param>
		/// <remarks>
		/// The order of the values returned by the <see cref="Clone"/> method
		/// is determined by the current <see cref="IsSorted"/> status.
		/// </remarks>
		public Variable CreateSubset(Filter filter)
		{
			// The view follows the given filter, and Clone copies its values in that order.
			return CreateView(filter).Clone();
		}

		/// <summary>
		/// Creates a view of this variable containing only a
		/// range of continuous data values.
		/// </summary>
		/// <param name="startIndex">The start index of the new variable.</param>
		/// <param name="endIndex">The upper bound of the indexes in the new variable</param>
		/// <exception cref="System.ArgumentOutOfRangeException">
		/// <paramref name="startIndex"/> or <paramref name="endIndex"/> are not within
		/// the range of variable data.
		/// </exception>
		public Variable CreateView(int startIndex, int endIndex)
		{
			// Example: with Length 5, CreateView(1, 3) builds Filter(5, 1, 3). Here endIndex is
			// passed through unchanged.
			if (startIndex < 0 || startIndex > Length)
				throw new ArgumentOutOfRangeException("startIndex");
			if (endIndex < 0 || endIndex > Length)
				throw new ArgumentOutOfRangeException("endIndex");
			return CreateView(new Filter(Length, startIndex, endIndex));
		}

		/// <summary>
		/// Gets the value of the variable at the specified index, respecting
		/// the current sort order and filter.
		/// </summary>
		public object GetValue(int index)
		{
			// This maps a position in the filtered, sorted view to the row in the underlying
			// storage. Example: with the sort filter [1, 2, 0], GetValue(0) reads unfiltered row
			// 1.
			if (this.Filter != null)
				index = Filter[index];
			return GetValueUnfiltered(index);
		}

		/// <summary>
		/// Sets the value of the variable at the specified index, respecting
		/// the current sort order and filter.
		/// </summary>
		public void SetValue(object value, int index)
		{
			// Writes use the same mapping as GetValue, so a value set at a view position is read
			// back at that position. The write may change the sorted order, but the filter is not
			// recomputed here.
			if (this.Filter != null)
				index = Filter[index];
			SetValueUnfiltered(value, index);
		}

		#endregion

		#region Public methods
		/// <summary>
		/// Copies the data from a filtered <see cref="Variable"/> into an array.
		/// </summary>
		/// <returns>
		/// An array containing all the variable's data values.
		/// </returns>
		public virtual System.Array ToArray()
		{
			// The result is always an object array of the filtered length, and the values are
			// boxed. Overrides may return a typed array.
			object[] result = new object[Length];
			for (int i = 0; i < Length; i++)
				result[i] = GetValue(i);
			return result;
		}

		/// <summary>
		/// Returns a <see cref="String"/> that represents the current <see cref="Variable"/>.
		/// </summary>
		/// <returns>
		/// A <see cref="String"/> that represents the current <see cref="Variable"/>.
		/// </returns>
		public override string ToString()
		{
			return name;
		}

		#endregion

		#region IComparer<int> Members

		/// <summary>
		/// Compares two values of this variable.
		/// </summary>
		/// <param name="x">The index of the first value to compare.</param>
		/// <param name="y">The index of the second value to compare.</param>
		/// <returns>
		/// Zero if the values are equal, a negative value if the value indicated by
		/// <strong>x</strong> is less than the value indicated by <strong>y</strong>, or
		/// a positive value if the value indicated by
		/// <strong>x</strong> is greater than the value indicated by <strong>y</strong>.
		/// </returns>
		/// <remarks>
		/// Derived classes should override this method. The following rules apply:
		/// <list type="number">
		/// <item>Compares values that are non-missing, and do not maintain an ordering based
		/// on an external sorting scheme. This means that two variables of the same type can
		/// always be compared to each other.</item>
		/// <item>Missing values should always be considered "less" than non-missing values.
		/// This means that if <c>a</c> is a missing value and <c>b</c> is not: <c>a.Compare(a,b) &lt;= 0</c>.
		/// </item>
		/// </list>
		/// </remarks>
		public virtual int Compare(int x, int y)
		{
			// This base version always fails. Subclasses that return true from IsSortable must
			// override it and order missing values below non-missing ones.
			throw new NotSupportedException();
			return 0;
		}

		/// <summary>
		/// Gets a value that indicates whether this variable
		/// can be sorted meaningfully.
		/// </summary>
		/// <value>
		/// <strong>true</strong> if this variable can be sorted
		/// meaningfully with <see cref="Compare(Int32,Int32)"/>,
		/// <strong>false</strong> otherwise.
		/// </value>
		public virtual bool IsSortable
		{
			// False by default, so the SortOrder setter refuses every order except None unless a
			// subclass opts in.
			get { return false; }
		}
		#endregion

		#region IList Members

		bool IList.IsReadOnly
		{
			get { return false; }
		}

		/// <summary>
		/// List indexing goes through the filter, so positions match the sorted, filtered view.
		/// </summary>
		object IList.this[int index]
		{
			get { return GetValue(index); }
			set
			{
				SetValue(value, index);
			}
		}

		/// <summary>
		/// Value-based list operations are not supported. Insert and RemoveAt are left to
		/// subclasses.
		/// </summary>
		void IList.Remove(object value)
		{
			throw new NotSupportedException();
		}

		bool IList.Contains(object value)
		{
			throw new NotSupportedException();
		}

		int IList.IndexOf(object value)
		{
			throw new NotSupportedException();
		}

		int IList.Add(object value)
		{
			throw new NotSupportedException();
		}

		#endregion

		#region IList Members

		bool IList.IsFixedSize
		{
			get { return false; }
		}

		#endregion

		#region ICollection Members

		bool ICollection.IsSynchronized
		{
			get { return false; }
		}

		/// <summary>
		/// Count reports the filtered Length, not UnfilteredLength.
		/// </summary>
		int ICollection.Count
		{
			get { return Length; }
		}

		void ICollection.CopyTo(System.Array array, int index)
		{
			if (array == null)
				throw new ArgumentNullException("array");
			if (index < 0)
				throw new ArgumentOutOfRangeException("index");
			// Example: copying 5 values starting at index 3 needs an array of at least 8 elements,
			// so a 7-element array throws.
			if (index + Length > array.Length)
				throw new System.ArgumentException(StringResources.GetString("cpyNoSpace"));
			for (int i = 0; i < Length; i++)
				array.SetValue(GetValue(i), index + i);
		}

		object ICollection.SyncRoot
		{
			// No synchronization object is offered; instances are not thread-safe.
			get { throw new NotSupportedException(); }
		}

		#endregion

		#region IEnumerable Members

		/// <summary>
		/// Returns an enumerator that enumerates the values in the <see cref="Variable"/>.
		/// </summary>
		/// <returns>An <see cref="IEnumerator"/> that can be used to
		/// enumerate the values in the <see cref="Variable"/>.</returns>
		public abstract IEnumerator GetEnumerator();
		#endregion

		#region Sort functions

		/// <summary>
		/// Adapts the variable's index comparison for Array.Sort and applies the direction given at
		/// construction.
		/// </summary>
		class VariableSorter : Comparer<int>
		{
			Variable variable;
			SortOrder sortOrder;

			public VariableSorter(Variable variable, SortOrder sortOrder)
			{
				this.variable = variable;
				this.sortOrder = sortOrder;
			}
			#region IComparer Members

			public override int Compare(int x, int y)
			{
				int result = variable.Compare(x, y);
				// Negating the result reverses the order. Missing values compare lowest, so they
				// come first in ascending order and last in descending order.
				if (sortOrder == SortOrder.Descending)
					result = -result;
				return result;
			}

			#endregion
		}
		#endregion
	}
}
