using System.Collections.Generic;

namespace Extreme.Mathematics.Generic.LinearAlgebra
{
    /// <summary>
    /// Fill-reducing orderings of sparse matrices by minimum degree: the node of least degree in
    /// the elimination graph is eliminated first (the lowest index on ties), and its neighbours
    /// then become a clique.
    /// </summary>
    /// <remarks>
    /// Patterns are in compressed column form: the row indexes of column c are
    /// a[p[c]] .. a[p[c + 1] - 1].
    /// </remarks>
    internal sealed class MinimumDegreeOrdering
    {
        /// <summary>
        /// Orders the columns of an <paramref name="rowCount"/> by <paramref name="columnCount"/>
        /// matrix for an LU factorization: minimum degree on the graph of AᵀA, in which two
        /// columns are joined when they have a row in common. On return p[k] is the column that
        /// comes k-th.
        /// </summary>
        /// <param name="length">The length of <paramref name="a"/>.</param>
        /// <param name="knobs">Parameters; none are used (null).</param>
        /// <param name="stats">Receives nothing; kept for the caller's workspace.</param>
        /// <returns><c>true</c> when the pattern is valid and an ordering was computed.</returns>
        public bool ComputeOrdering(int rowCount, int columnCount, int length, int[] a, int[] p, double[] knobs, int[] stats)
        {
            if (rowCount < 0 || columnCount < 0 || a == null || p == null || p.Length < columnCount + 1)
                return false;
            if (p[columnCount] > length)
                return false;
            // The columns of each row.
            var rows = new List<int>[rowCount];
            for (int i = 0; i < rowCount; i++)
                rows[i] = new List<int>();
            for (int c = 0; c < columnCount; c++)
                for (int k = p[c]; k < p[c + 1]; k++)
                {
                    int r = a[k];
                    if (r < 0 || r >= rowCount)
                        return false;
                    rows[r].Add(c);
                }
            var adjacency = NewGraph(columnCount);
            foreach (var row in rows)
                for (int i = 0; i < row.Count; i++)
                    for (int j = i + 1; j < row.Count; j++)
                        Join(adjacency, row[i], row[j]);
            Eliminate(adjacency, p);
            return true;
        }

        /// <summary>
        /// Orders the rows and columns of a symmetric <paramref name="n"/> by <paramref name="n"/>
        /// matrix, of which <paramref name="a"/> holds one or both triangles: minimum degree on
        /// the graph of A + Aᵀ without the diagonal. On return perm[k] is the row and column that
        /// comes k-th, and perm[n] is -1.
        /// </summary>
        /// <returns><c>true</c> when the pattern is valid and an ordering was computed.</returns>
        public bool ComputeOrdering(int n, int[] a, int[] p, int[] perm, double[] knobs, int[] stats)
        {
            if (n < 0 || a == null || p == null || perm == null || p.Length < n + 1 || perm.Length < n)
                return false;
            var adjacency = NewGraph(n);
            for (int c = 0; c < n; c++)
                for (int k = p[c]; k < p[c + 1]; k++)
                {
                    int r = a[k];
                    if (r < 0 || r >= n)
                        return false;
                    if (r != c)
                        Join(adjacency, r, c);
                }
            Eliminate(adjacency, perm);
            if (perm.Length > n)
                perm[n] = -1;
            return true;
        }

        private static HashSet<int>[] NewGraph(int n)
        {
            var adjacency = new HashSet<int>[n];
            for (int i = 0; i < n; i++)
                adjacency[i] = new HashSet<int>();
            return adjacency;
        }

        private static void Join(HashSet<int>[] adjacency, int i, int j)
        {
            adjacency[i].Add(j);
            adjacency[j].Add(i);
        }

        /// <summary>
        /// Eliminates the nodes in minimum-degree order and writes them to
        /// <paramref name="order"/>.
        /// </summary>
        private static void Eliminate(HashSet<int>[] adjacency, int[] order)
        {
            int n = adjacency.Length;
            var eliminated = new bool[n];
            for (int k = 0; k < n; k++)
            {
                int best = -1;
                for (int i = 0; i < n; i++)
                    if (!eliminated[i] && (best < 0 || adjacency[i].Count < adjacency[best].Count))
                        best = i;
                order[k] = best;
                eliminated[best] = true;
                var neighbours = new List<int>(adjacency[best]);
                foreach (int i in neighbours)
                    adjacency[i].Remove(best);
                for (int i = 0; i < neighbours.Count; i++)
                    for (int j = i + 1; j < neighbours.Count; j++)
                        Join(adjacency, neighbours[i], neighbours[j]);
                adjacency[best].Clear();
            }
        }
    }
}
