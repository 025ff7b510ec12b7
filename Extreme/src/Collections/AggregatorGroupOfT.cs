namespace Extreme.Collections
{
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using System.Threading;
    using Extreme.Collections;
    using Extreme.Mathematics;
    using Extreme.Mathematics.Generic;

    /// <summary>
    /// Groups aggregator classes. Specific <see cref="IAggregator{T}"/> instances can be
    /// retrieved by calling the <see cref="AggregatorGroup{T}.Specialize{T}()"/> method with a specific
    /// data type.
    /// </summary>
    /// <typeparam name="T">
    /// The type of the values that specialized aggregators produce.
    /// </typeparam>
    public class AggregatorGroup<T> : AggregatorGroup
    {
        private Dictionary<Type, IAggregator<T>> cachedAggregators;

        /// <summary>
        /// Initializes a new instance of the <see cref="AggregatorGroup{T}"/> class
        /// with the specified name.
        /// </summary>
        /// <param name="name">
        /// A <see cref="string"/> indicating the name of the aggregator group.
        /// </param>
        protected AggregatorGroup(string name) : base(name)
        {
            // Nothing to initialize.
        }

        /// <inheritdoc />
        public override bool TrySpecialize(Type type, out IAggregator aggregator)
        {
            IAggregator<T> temp;
            var result = this.TrySpecialize(type, out temp);
            aggregator = temp;
            return result;
        }

        /// <summary>
        /// Returns an instance of an <see cref="IAggregator{T}"/> specialized for the specified type.
        /// </summary>
        /// <param name="type">
        /// An instance of the <see cref="Type"/> class that denotes the type for which to specialize
        /// the new aggregator.
        /// </param>
        /// <returns>
        /// An instance of a class that implements <see cref="IAggregator{T}"/> specialized for the
        /// specified type, or an aggregator that only produces missing values if the aggregator
        /// is not available for the specified type.
        /// </returns>
        public IAggregator<T> Specialize(Type type)
        {
            IAggregator<T> result;

            if (!this.TrySpecialize(type, out result))
            {
                return NullAggregator<T>.Instance;
            }

            return result;
        }

        /// <summary>
        /// Returns an instance of an <see cref="IAggregator{T}"/> specialized for the type denoted by
        /// the generic type parameter.
        /// </summary>
        /// <typeparam name="U">
        /// A type for which to specialize the aggregator.
        /// </typeparam>
        /// <param name="aggregator">
        /// When successful, a reference to an instance of the aggregator specialized for the specified
        /// type; otherwise a reference to <see langword="null"/>.
        /// </param>
        /// <returns>
        /// <see langword="true"/> if the aggregator is available for the specified type, <see langword="false"/>
        /// otherwise.
        /// </returns>
        public bool TrySpecialize<U>(out IAggregator<T> aggregator)
        {
            if (this.cachedAggregators == null)
            {
                Interlocked.CompareExchange(
                    ref this.cachedAggregators, new Dictionary<Type, IAggregator<T>>(), null);
            }

            bool found;
            lock (this.cachedAggregators)
            {
                found = this.cachedAggregators.TryGetValue(typeof(U), out aggregator);
            }

            if (!found)
            {
                if (!this.TrySpecialize(typeof(U), out aggregator))
                {
                    aggregator = null;
                    return false;
                }
                else
                {
                    lock (this.cachedAggregators)
                    {
                        this.cachedAggregators[typeof(U)] = aggregator;
                    }
                }
            }

            return true;
        }

        /// <summary>
        /// Returns an instance of an <see cref="Aggregator{X,T}"/> specialized for the type denoted by
        /// the generic type parameter.
        /// </summary>
        /// <typeparam name="U">
        /// A type for which to specialize the aggregator.
        /// </typeparam>
        /// <returns>
        /// An instance of the aggregator specialized for the specified type.
        /// </returns>
        /// <exception cref="InvalidOperationException">
        /// The aggregator is not available for the specified type.
        /// </exception>
        public Aggregator<U, T> Specialize<U>()
        {
            Aggregator<U, T> result;

            if (!this.TrySpecialize<U>(out result))
            {
                throw new InvalidOperationException("The aggregator is not available for the specified type.");
            }

            return result;
        }

        /// <summary>
        /// Returns an instance of an <see cref="Aggregator{X,T}"/> specialized for the type denoted by
        /// the generic type parameter.
        /// </summary>
        /// <typeparam name="U">
        /// A type for which to specialize the aggregator.
        /// </typeparam>
        /// <param name="aggregator">
        /// When successful, a reference to an instance of the aggregator specialized for the specified
        /// type; otherwise a reference to <see langword="null"/>.
        /// </param>
        /// <returns>
        /// <see langword="true"/> if the aggregator is available for the specified type, <see langword="false"/>
        /// otherwise.
        /// </returns>
        public bool TrySpecialize<U>(out Aggregator<U, T> aggregator)
        {
            IAggregator<T> result;

            if (this.TrySpecialize(typeof(U), out result))
            {
                aggregator = (Aggregator<U, T>)result;
                return true;
            }
            else
            {
                aggregator = null;
                return false;
            }
        }

        /// <summary>
        /// When overridden in a derived class, instantiates and assigns to the aggregator argument an
        /// aggregator specialized for the type denoted by the type argument. Returns <see langword="true"/>
        /// if the specialized aggregator was successfully instantiated and assigned, <see langword="false"/>
        /// otherwise.
        /// </summary>
        /// <param name="type">
        /// An instance of the <see cref="Type"/> class that denotes the type for which to specialize
        /// the new aggregator.
        /// </param>
        /// <param name="aggregator">
        /// A reference (out parameter) to an <see cref="IAggregator{T}"/> instance.
        /// </param>
        /// <returns>
        /// <see langword="true"/> if the new aggregator could be specialized, <see langword="false"/>
        /// otherwise.
        /// </returns>
        protected virtual bool TrySpecialize(Type type, out IAggregator<T> aggregator)
        {
            aggregator = null;
            return false;
        }

        /// <summary>
        /// Applies an aggregator to the specified <see cref="IVector"/> array.
        /// </summary>
        /// <typeparam name="U">
        /// The type of the values that the aggregator processes.
        /// </typeparam>
        /// <param name="values">
        /// The array with values to process with the aggregator.
        /// </param>
        /// <param name="result">
        /// When successful, the result the aggregator generated from the specified
        /// array; otherwise unchanged.
        /// </param>
        /// <returns>
        /// <see langword="true"/> if the aggregator was available for the type of this array;
        /// otherwise, <see langword="false"/>.
        /// </returns>
        public bool TryAggregate<U>(IVector values, out T result)
        {
            return this.Specialize<U>().TryAggregate(values.As<U>(), out result);
        }

        /// <summary>
        /// Applies an aggregator to all values of the specified <see cref="IVector"/> array at the
        /// indicated positions.
        /// </summary>
        /// <typeparam name="U">
        /// The type of the values that the aggregator processes.
        /// </typeparam>
        /// <param name="values">
        /// The array with values to process with the aggregator.
        /// </param>
        /// <param name="indexes">
        /// An <see cref="Array1D{Int32}"/> instance of indexes for which values to apply the aggregator.
        /// </param>
        /// <param name="length">
        /// The length of the specified array of indexes.
        /// </param>
        /// <param name="result">
        /// When successful, the result the aggregator generated from the specified
        /// array; otherwise unchanged.
        /// </param>
        /// <returns>
        /// <see langword="true"/> if the aggregator was successful and <see langword="false"/>
        /// if it was not (for instance if the array type is not supported by the aggregator).
        /// </returns>
        public bool TryAggregate<U>(IVector values, Array1D<int> indexes, int length, out T result)
        {
            return this.Specialize<U>().TryAggregate(values.As<U>(), indexes, length, out result);
        }

        /// <summary>
        /// Applies an aggregator to all values of the specified <see cref="IVector"/> array
        /// between the specified indexes.
        /// </summary>
        /// <typeparam name="U">
        /// The type of the values that the aggregator processes.
        /// </typeparam>
        /// <param name="values">
        /// The array with values to process with the aggregator.
        /// </param>
        /// <param name="startIndex">
        /// The start index of the range within which to apply the aggregator.
        /// </param>
        /// <param name="endIndex">
        /// The end index of the range within which to apply the aggregator.
        /// </param>
        /// <param name="result">
        /// When successful, the result the aggregator generated from the specified
        /// array; otherwise unchanged.
        /// </param>
        /// <returns>
        /// <see langword="true"/> if the aggregator was applied successfully, <see langword="false"/>
        /// otherwise.
        /// </returns>
        public bool TryAggregate<U>(IVector values, int startIndex, int endIndex, out T result)
        {
            return this.Specialize<U>().TryAggregate(values.As<U>(), startIndex, endIndex, out result);
        }

        /// <summary>
        /// Applies the aggregator to the values of an <see cref="IVector"/> in accordance with the
        /// specified grouping partition and stores the result in the specified <see cref="IVector"/> array.
        /// If <paramref name="result"/> is <see langword="null" />, an appropriate vector type is
        /// constructed based on the data type the aggregator produces.
        /// </summary>
        /// <typeparam name="U">
        /// The type of the values that the aggregator works with.
        /// </typeparam>
        /// <param name="values">
        /// The array with values to process with the aggregator.
        /// </param>
        /// <param name="grouping">
        /// An <see cref="IGrouping"/> instance representing the grouping partition according to
        /// which to apply the aggregator and assign the returned values to the corresponding
        /// array element in <paramref name="result"/>.
        /// </param>
        /// <param name="result">
        /// The array in which to store the results of the applied aggregator.
        /// </param>
        /// <returns>
        /// The array the result is stored in.
        /// </returns>
        public IVector AggregateInto<U>(IVector values, IGrouping grouping, IVector result)
        {
            return this.Specialize<U>().AggregateInto(values.As<U>(), grouping, result != null ? result.As<T>() : null);
        }

        /// <summary>
        /// Applies the aggregator to the elements of an <see cref="Vector{T}"/> in accordance with
        /// the specified grouping partition and stores the result in the specified <see cref="Vector{T}"/>
        /// array (or creates a new one if <paramref name="result"/> is <see langword="null" />).
        /// </summary>
        /// <typeparam name="U">
        /// The type of the values that the aggregator works with.
        /// </typeparam>
        /// <param name="values">
        /// The array with values to process with the aggregator.
        /// </param>
        /// <param name="grouping">
        /// An <see cref="IGrouping"/> instance representing the grouping partition according to
        /// which to apply the aggregator and assign the returned values to the corresponding
        /// array element in <paramref name="result"/>.
        /// </param>
        /// <param name="result">
        /// The array in which to store the results of the applied aggregator.
        /// </param>
        /// <returns>
        /// The array the result is stored in.
        /// </returns>
        public Vector<T> AggregateInto<U>(IVector values, IGrouping grouping, Vector<T> result)
        {
            return this.Specialize<U>().AggregateInto(values.As<U>(), grouping, result);
        }
                
        /// <summary>
        /// Applies an aggregator to the specified enumerable.
        /// </summary>
        /// <typeparam name="U">
        /// The type of the values that the aggregator processes.
        /// </typeparam>
        /// <param name="values">
        /// The array with values to process with the aggregator.
        /// </param>
        /// <param name="checkForMissingValues">
        /// <see langword="true"/> to tell the aggregator to assume that the array of values contains
        /// missing values that it needs to identify and skip, <see langword="false"/> to assume
        /// that there are no missing values so that the aggregator can skip minus value checking.
        /// </param>
        /// <param name="result">
        /// When successful, the result the aggregator generated from the specified
        /// array; otherwise default(T).
        /// </param>
        /// <returns>
        /// <see langword="true"/> if the aggregator was successful, <see langword="false"/>
        /// if it was not (e.g. if the sequence type is not supported).
        /// </returns>
        public bool TryAggregate<U>(IEnumerable<U> values, bool checkForMissingValues, out T result)
        {
            return this.Specialize<U>().TryAggregate(values, checkForMissingValues, out result);
        }

        /// <summary>
        /// Applies the aggregator to the elements of a <see cref="Vector{T}"/>.
        /// </summary>
        /// <typeparam name="U">
        /// The type of the values that the aggregator processes.
        /// </typeparam>
        /// <param name="values">
        /// The vector with values to process with the aggregator.
        /// </param>
        /// <returns>
        /// The result the aggregator generated from the elements of the specified
        /// array.
        /// </returns>
        public T Aggregate<U>(Vector<U> values)
        {
            T result;
            var success = this.Specialize<U>().TryAggregate(values, out result);

            return result;
        }

        /// <summary>
        /// Applies the aggregator to the elements of a <see cref="Vector{T}"/>.
        /// </summary>
        /// <typeparam name="U">
        /// The type of the values that the aggregator processes.
        /// </typeparam>
        /// <param name="values">
        /// The vector with values to process with the aggregator.
        /// </param>
        /// <param name="result">
        /// When successful, the result the aggregator generated from the specified
        /// array; otherwise unchanged.
        /// </param>
        /// <returns>
        /// <see langword="true"/> if the aggregator was successful and <see langword="false"/>
        /// if it was not (for instance if the array type is not supported by the aggregator).
        /// </returns>
        public bool TryAggregate<U>(Vector<U> values, out T result)
        {
            return this.Specialize<U>().TryAggregate(values, out result);
        }

        /// <summary>
        /// Applies an aggregator to all values of the specified <see cref="Vector{T}"/> array at the
        /// indicated positions.
        /// </summary>
        /// <typeparam name="U">
        /// The type of the values that the aggregator processes.
        /// </typeparam>
        /// <param name="values">
        /// The vector with values to process with the aggregator.
        /// </param>
        /// <param name="indexes">
        /// An <see cref="Array1D{Int32}"/> instance of indexes for which values to apply the aggregator.
        /// </param>
        /// <param name="length">
        /// The length of the specified array of indexes.
        /// </param>
        /// <param name="result">
        /// When successful, the result the aggregator generated from the specified
        /// array; otherwise unchanged.
        /// </param>
        /// <returns>
        /// <see langword="true"/> if the aggregator was successful and <see langword="false"/>
        /// if it was not (for instance if the array type is not supported by the aggregator).
        /// </returns>
        public bool TryAggregate<U>(Vector<U> values, Array1D<int> indexes, int length, out T result)
        {
            return this.Specialize<U>().TryAggregate(values, indexes, length, out result);
        }

        /// <summary>
        /// Applies an aggregator to all values of the specified <see cref="Vector{T}"/>
        /// between the specified indexes.
        /// </summary>
        /// <typeparam name="U">
        /// The type of the values that the aggregator processes.
        /// </typeparam>
        /// <param name="values">
        /// The vector with values to process with the aggregator.
        /// </param>
        /// <param name="startIndex">
        /// The start index of the range within which to apply the aggregator.
        /// </param>
        /// <param name="endIndex">
        /// The end index of the range within which to apply the aggregator.
        /// </param>
        /// <param name="result">
        /// When successful, the result the aggregator generated from the specified
        /// array; otherwise unchanged.
        /// </param>
        /// <returns>
        /// <see langword="true"/> if the aggregator was applied successfully, <see langword="false"/>
        ///otherwise.
        /// </returns>
        public bool TryAggregate<U>(Vector<U> values, int startIndex, int endIndex, out T result)
        {
            return this.Specialize<U>().TryAggregate(values, startIndex, endIndex, out result);
        }

        /// <summary>
        /// Applies the aggregator to the elements of a <see cref="Vector{T}"/> in accordance with
        /// the specified grouping partition.
        /// </summary>
        /// <typeparam name="U">
        /// The type of the values that the aggregator works with.
        /// </typeparam>
        /// <param name="values">
        /// The vector with values to process with the aggregator.
        /// </param>
        /// <param name="grouping">
        /// An <see cref="IGrouping"/> instance representing the grouping partition according to
        /// which to apply the aggregator.
        /// </param>
        /// <returns>
        /// A vector storing the results of applying the aggregator to each of the grouped
        /// series of array elements.
        /// </returns>
        public Vector<T> Aggregate<U>(Vector<U> values, IGrouping grouping)
        {
            return this.Specialize<U>().AggregateInto(values, grouping, null);
        }

        /// <summary>
        /// Applies the aggregator to the elements of a <see cref="Vector{T}"/> in accordance with
        /// the specified grouping levels and stores the result in the specified <see cref="Vector{T}"/>
        /// array (or creates a new one if <paramref name="result"/> is <see langword="null" />).
        /// </summary>
        /// <typeparam name="U">
        /// The type of the values that the aggregator works with.
        /// </typeparam>
        /// <param name="values">
        /// The array with values to process with the aggregator.
        /// </param>
        /// <param name="levels">
        /// An array of <see cref="Int32"/> values specifying the grouping levels of the corresponding
        /// elements of <paramref name="values"/> according to which to apply the aggregator and
        /// assign the result to the corresponding array element in <paramref name="result"/>.
        /// </param>
        /// <param name="result">
        /// The vector in which to store the results of the applied aggregator.
        /// </param>
        /// <returns>
        /// A vector storing the results of the applied aggregator.
        /// </returns>
        public Vector<T> AggregateInto<U>(Vector<U> values, int[] levels, Vector<T> result)
        {
            return this.Specialize<U>().AggregateInto(values, levels, result);
        }

        /// <summary>
        /// Applies the aggregator to the elements of a <see cref="Vector{T}"/> in accordance with
        /// the specified grouping partition and stores the result in the specified <see cref="Vector{T}"/>
        /// array (or creates a new one if <paramref name="result"/> is <see langword="null" />).
        /// </summary>
        /// <typeparam name="U">
        /// The type of the values that the aggregator works with.
        /// </typeparam>
        /// <param name="values">
        /// The array with values to process with the aggregator.
        /// </param>
        /// <param name="grouping">
        /// An <see cref="IGrouping"/> instance representing the grouping partition according to
        /// which to apply the aggregator and assign the returned values to the corresponding
        /// array element in <paramref name="result"/>.
        /// </param>
        /// <param name="result">
        /// The vector in which to store the results of the applied aggregator.
        /// </param>
        /// <returns>
        /// A vector storing the results of the applied aggregator.
        /// </returns>
        public Vector<T> AggregateInto<U>(Vector<U> values, IGrouping grouping, Vector<T> result)
        {
            return grouping.AggregateInto<U, T>(values, this.Specialize<U>(), result);
        }

        /// <summary>
        /// Implements <see cref="AggregatorGroup{T}"/> to wrap aggregator functions on specific
        /// argument types, returning an aggregator specialized for the specified type.
        /// </summary>
        /// <typeparam name="A">
        /// The type of values that the aggregator function accepts.
        /// </typeparam>
        internal class FunctionAggregatorGroup<A> : AggregatorGroup<T>
        {
            private Func<Vector<A>, T> aggregatorFunction;
            private Aggregator<A, T>.DelegateAggregator specializedAggregator;

            public FunctionAggregatorGroup(Func<Vector<A>, T> aggregator)
                : base("<fun>")
            {
                this.aggregatorFunction = aggregator;
                this.specializedAggregator = new Aggregator<A, T>.DelegateAggregator(aggregator);
            }

            protected override bool TrySpecialize(Type type, out IAggregator<T> aggregator)
            {
                if (type == typeof(A))
                {
                    aggregator = this.specializedAggregator;
                }
                else
                {
                    var closedType = typeof(AggregatorGroup<>.FunctionAggregatorGroup<>.SpecializedAggregator<>)
                        .MakeGenericType(typeof(T), typeof(A), type);
                    aggregator = (IAggregator<T>)Activator.CreateInstance(
                        closedType,
                        this.aggregatorFunction);
                }

                return true;
            }

            /// <summary>
            /// Specialized for a type T2, defining the implementation with the field initialized
            /// in the constructor (kind of hacky way to dynamically create specialized aggregators).
            /// </summary>
            /// <typeparam name="T2">
            /// The type that this instance is specialized for.
            /// </typeparam>
            private class SpecializedAggregator<T2> : Aggregator<T2, T>
            {
                private Func<Vector<A>, T> aggregatorFunction;

                public SpecializedAggregator(Func<Vector<A>, T> aggregator)
                {
                    this.aggregatorFunction = aggregator;
                }

                public override bool TryAggregate(Vector<T2> values, out T result)
                {
                    result = this.aggregatorFunction(values.As<A>());
                    return true;
                }
            }
        }
    }
}
