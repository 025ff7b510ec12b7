using Extreme.Mathematics;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme;

/// <summary>
/// This is a private structure. To be fully functional, it needs to have either support for
/// copy-on-write in clients that reference the internal array, or no built-in support for
/// resize, in which case this functionality is transferred to clients.
/// </summary>
///
internal struct ArrayStack<A>
{
    /// <summary>
    /// Because this is a struct, copies share the Items array but each has its own Count.
    /// </summary>
    public int Count;
    public readonly A[] Items;

    /// <summary>
    /// The capacity is fixed; a push past it throws IndexOutOfRangeException, because nothing here
    /// resizes Items.
    /// </summary>
    public ArrayStack(int capacity) {
        Items = new A[capacity];
        Count = 0;
    }

    public void Clear() {
        Count = 0;
    }

    public void Push(A value) {
        // Writes at Count and then increments it, so Count is always the next free slot.
        Items[Count++] = value;
    }

    public void PushMulti(A value) {
        Items[Count++] = value;
    }

    public A PopMulti() {
        // Decrements before reading, so it returns the most recent push. On an empty stack the
        // index is -1 and it throws.
        return Items[--Count];
    }
}
