using System;
using System.Collections.Generic;

namespace Extreme.Mathematics
{
    /// <summary>
    /// An object whose elements (rows, columns, entries) can be reordered in place.
    /// </summary>
    public interface IPermutable
    {
        /// <summary>
        /// Reorders the elements according to the permutation.
        /// </summary>
        void Permute(Permutation permutation);

        /// <summary>
        /// Interchanges two elements.
        /// </summary>
        void Swap(int index1, int index2);
    }

    /// <summary>
    /// A permutation of the integers 0 to Length-1. Applying it moves the element at index k to
    /// index this[k]; <see cref="Inverse(int)"/> gives the index that moves to a position.
    /// </summary>
    [Serializable]
    public sealed class Permutation
    {
        internal int[] perm;

        /// <summary>
        /// The identity permutation of the given length.
        /// </summary>
        public Permutation(int length)
        {
            if (length < 0)
                throw new ArgumentOutOfRangeException("length");
            perm = new int[length];
            for (int i = 0; i < length; i++)
                perm[i] = i;
        }

        /// <summary>
        /// The permutation that moves element k to index <paramref name="permutation"/>[k].
        /// </summary>
        public Permutation(int[] permutation)
        {
            if (permutation == null)
                throw new ArgumentNullException("permutation");
            var seen = new bool[permutation.Length];
            foreach (int p in permutation)
            {
                if (p < 0 || p >= permutation.Length || seen[p])
                    throw new ArgumentException("permutation");
                seen[p] = true;
            }
            perm = (int[])permutation.Clone();
        }

        /// <summary>
        /// The permutation whose element at index k is taken from <paramref name="sources"/>[k],
        /// as the column pivots of a QR decomposition list them.
        /// </summary>
        internal static Permutation FromColumnPivots(int[] sources)
        {
            return new Permutation(sources).GetInverse();
        }

        public int Length
        {
            get { return perm.Length; }
        }

        /// <summary>
        /// The index that element <paramref name="index"/> moves to.
        /// </summary>
        public int this[int index]
        {
            get { return perm[index]; }
        }

        /// <summary>
        /// The index of the element that moves to <paramref name="index"/>.
        /// </summary>
        public int Inverse(int index)
        {
            for (int i = 0; i < perm.Length; i++)
                if (perm[i] == index)
                    return i;
            throw new ArgumentOutOfRangeException("index");
        }

        public Permutation GetInverse()
        {
            var inverse = new int[perm.Length];
            for (int i = 0; i < perm.Length; i++)
                inverse[perm[i]] = i;
            return new Permutation(inverse);
        }

        public bool IsIdentity
        {
            get
            {
                for (int i = 0; i < perm.Length; i++)
                    if (perm[i] != i)
                        return false;
                return true;
            }
        }

        /// <summary>
        /// True when the permutation is a product of an even number of interchanges: the length
        /// less the number of cycles is even.
        /// </summary>
        public bool IsEven
        {
            get
            {
                var visited = new bool[perm.Length];
                int cycles = 0;
                for (int i = 0; i < perm.Length; i++)
                {
                    if (visited[i])
                        continue;
                    cycles++;
                    for (int j = i; !visited[j]; j = perm[j])
                        visited[j] = true;
                }
                return (perm.Length - cycles) % 2 == 0;
            }
        }

        /// <summary>
        /// Reorders the elements of the list in place: element k moves to index this[k].
        /// </summary>
        public void Apply<T>(IList<T> list)
        {
            if (list == null)
                throw new ArgumentNullException("list");
            var copy = new T[perm.Length];
            for (int k = 0; k < perm.Length; k++)
                copy[k] = list[k];
            for (int k = 0; k < perm.Length; k++)
                list[perm[k]] = copy[k];
        }

        /// <summary>
        /// Reorders the object through interchanges, one cycle at a time.
        /// </summary>
        public void Apply(IPermutable permutable)
        {
            if (permutable == null)
                throw new ArgumentNullException("permutable");
            var visited = new bool[perm.Length];
            for (int i = 0; i < perm.Length; i++)
            {
                if (visited[i])
                    continue;
                visited[i] = true;
                // Index i holds, in turn, each element of the cycle until it gets its own.
                for (int next = perm[i]; next != i; next = perm[next])
                {
                    permutable.Swap(i, next);
                    visited[next] = true;
                }
            }
        }

        /// <summary>
        /// Undoes <see cref="Apply{T}(IList{T})"/>: the element at index this[k] moves back to k.
        /// </summary>
        public void ApplyInverse<T>(IList<T> list)
        {
            GetInverse().Apply(list);
        }

        public void ApplyInverse(IPermutable permutable)
        {
            GetInverse().Apply(permutable);
        }
    }
}
