/*
 * Computes the dot product of two sparse vectors using only their stored entries, read as index
 * and value arrays bounded by Beg and End. When one vector stores more than twelve times as many
 * entries as the other, DotProduct hands off to DotProductBySearch with the shorter vector first,
 * which binary-searches the longer index list for each short index. Otherwise it merges the two
 * index lists in ascending order, adding products only where indexes match.
 */
using Extreme.Mathematics.Algorithms;

namespace Extreme
{
    /// <summary>
    /// Contains methods to calculate the dot product of two sparse vectors.
    /// </summary>
    /// <typeparam name="A">The type of the items of the vectors.</typeparam>
    internal static class SparseVectorDotProduct<A>
    {
        /// <summary>
        /// Calculates the dot product of the two sparse vectors.
        /// </summary>
        /// <param name="a">The first vector.</param>
        /// <param name="b">The second vector.</param>
        public static A DotProduct(ISparseVector<A> a, ISparseVector<A> b)
        {
            SparseArray<A> aData = a.GetStoredEntries();
            SparseArray<A> bData = b.GetStoredEntries();
            int vind1 = aData.Beg;
            int vind2 = aData.End;
            int uind1 = bData.Beg;
            int uind2 = bData.End;
            int vUsed = vind2 - vind1;
            int uUsed = uind2 - uind1;

            // The factor of twelve picks the strategy: for example, 3 stored entries against 40
            // gives 36 < 40, so each of a's 3 indexes is searched for in b.
            if (12 * vUsed < uUsed)
            {
                return DotProductBySearch(a, b);
            }
            else if (12 * uUsed < vUsed)
            {
                return DotProductBySearch(b, a);
            }

            // When exactly one side is empty, the check above has already sent it to the search
            // path, which returns zero, so this line handles the case where both are empty.
            if (vind1 == vind2 || uind1 == uind2)
                return Extreme.Mathematics.Operations<A>.Zero;

            int[] vind = aData.Indexes;
            A[] v = aData.Values;
            int[] uind = bData.Indexes;
            A[] u = bData.Values;

            int vi = vind[vind1];
            int ui = uind[uind1];
            A sum = Extreme.Mathematics.Operations<A>.Zero;

            // Each pass advances whichever cursor points at the smaller index until the two meet,
            // and the sum is returned as soon as either list runs out.
            while (true)
            {
                while (vi < ui)
                {
                    vind1++;
                    if (vind1 == vind2)
                        return sum;
                    vi = vind[vind1];
                }
                while (ui < vi)
                {
                    uind1++;
                    if (uind1 == uind2)
                        return sum;
                    ui = uind[uind1];
                }
                if (vi == ui)
                {
                    // The post-increments move both cursors past the matched pair before the
                    // bounds checks.
                    sum = Extreme.Mathematics.Operations<A>.Add(sum, Extreme.Mathematics.Operations<A>.Multiply(v[vind1++], u[uind1++]));
                    if (vind1 == vind2)
                        break;
                    if (uind1 == uind2)
                        break;
                    vi = vind[vind1];
                    ui = uind[uind1];
                }
            }
            return sum;
        }

        private static A DotProductBySearch(ISparseVector<A> a, ISparseVector<A> b)
        {
            SparseArray<A> aData = a.GetStoredEntries();
            SparseArray<A> bData = b.GetStoredEntries();
            A sum = Extreme.Mathematics.Operations<A>.Zero;

            int vind2 = aData.End;
            int i = bData.Beg;
            int iend = bData.End;
            int[] vind = aData.Indexes;
            A[] v = aData.Values;
            int[] uind = bData.Indexes;
            A[] u = bData.Values;
            for (int vi = aData.Beg; vi < vind2 && i < iend; vi++)
            {
                // Each search starts at i and sets it, and a match moves i past the found entry,
                // so later searches skip the matched entries.
                bool found = ArrayHelpers.BinarySearch(uind, i, iend - i, vind[vi], out i);
                if (found)
                    sum = Extreme.Mathematics.Operations<A>.Add(sum, Extreme.Mathematics.Operations<A>.Multiply(v[vi], u[i++]));
            }
            return sum;
        }
    }
}
