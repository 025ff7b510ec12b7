/*
 * Wraps one value as a sequence that yields it exactly once; the implicit conversion lets a bare
 * value be passed wherever this sequence type is expected.
 */
using System.Collections;
using System.Collections.Generic;

namespace Extreme;

/// <summary>
/// Represents a sequence that contains exactly one value.
/// </summary>
internal struct SingleValueEnumerable<A> : IEnumerable<A>
{
    private readonly A value;

    public SingleValueEnumerable(A value) {
        this.value = value;
    }

    public static implicit operator SingleValueEnumerable<A>(A value) {
        return new SingleValueEnumerable<A>(value);
    }

    /// <summary>
    /// Each call builds a fresh iterator, so the sequence can be enumerated any number of times.
    /// </summary>
    public IEnumerator<A> GetEnumerator() {
        yield return value;
    }

    IEnumerator IEnumerable.GetEnumerator() {
        return GetEnumerator();
    }
}
