namespace Extreme
{
    using System;
    using System.Collections.Generic;

    /// <summary>
    /// A priority queue (binary heap) that hands out its entries smallest key first.
    /// </summary>
    internal class PriorityQueue<TKey, TValue> where TKey : IComparable<TKey>
    {
        KeyValuePair<TKey, TValue>[] heap;
        int count;

        public PriorityQueue(int capacity)
        {
            heap = new KeyValuePair<TKey, TValue>[Math.Max(capacity, 4)];
        }

        /// <summary>Empties the queue.</summary>
        public void Clear()
        {
            count = 0;
        }

        /// <summary>Adds an entry.</summary>
        public void Enqueue(TKey key, TValue value)
        {
            if (count == heap.Length)
                Array.Resize(ref heap, 2 * heap.Length);
            int i = count++;
            var entry = new KeyValuePair<TKey, TValue>(key, value);
            while (i > 0)
            {
                int parent = (i - 1) / 2;
                if (heap[parent].Key.CompareTo(key) <= 0)
                    break;
                heap[i] = heap[parent];
                i = parent;
            }
            heap[i] = entry;
        }

        /// <summary>The number of entries.</summary>
        public int get_Count()
        {
            return count;
        }

        /// <summary>Removes and returns the entry with the smallest key.</summary>
        public KeyValuePair<TKey, TValue> Dequeue()
        {
            if (count == 0)
                throw new InvalidOperationException();
            var top = heap[0];
            var last = heap[--count];
            int i = 0;
            while (true)
            {
                int child = 2 * i + 1;
                if (child >= count)
                    break;
                if (child + 1 < count && heap[child + 1].Key.CompareTo(heap[child].Key) < 0)
                    child++;
                if (last.Key.CompareTo(heap[child].Key) <= 0)
                    break;
                heap[i] = heap[child];
                i = child;
            }
            heap[i] = last;
            return top;
        }
    }
}
