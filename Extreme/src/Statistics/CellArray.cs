using System;
using System.Collections.Generic;

namespace Extreme.Statistics
{
    /// <summary>
    /// The cells of a cross-classification: for each combination of levels of the factors, and
    /// for the margins where a factor is taken over all its levels (<see cref="Cell.All"/>), the
    /// count, sum and sum of squares of the values that fall in it.
    /// </summary>
    public class CellArray
    {
        private readonly NumericalVariable values;
        private readonly CategoricalVariable[] factors;
        private readonly Dictionary<string, Cell> cells = new Dictionary<string, Cell>();
        private bool isBalanced;
        private int observationsPerCell;

        /// <summary>Initializes the cells of <paramref name="values"/> classified by the given factors.</summary>
        public CellArray(NumericalVariable values, params CategoricalVariable[] factors)
        {
            if (values == null)
                throw new ArgumentNullException("values");
            if (factors == null || factors.Length == 0)
                throw new ArgumentNullException("factors");
            foreach (CategoricalVariable factor in factors)
            {
                if (factor == null)
                    throw new ArgumentNullException("factors");
                if (factor.Length != values.Length)
                    throw new Extreme.Mathematics.DimensionMismatchException(Extreme.Mathematics.DimensionType.Length, "values", Extreme.Mathematics.DimensionType.Length, "factors");
            }
            this.values = values;
            this.factors = factors;
        }

        /// <summary>
        /// Counts the values into the cells; an observation with a missing value or level is left
        /// out.
        /// </summary>
        public void Compute()
        {
            cells.Clear();
            int k = factors.Length;
            int[] levels = new int[k], key = new int[k];
            for (int i = 0; i < values.Length; i++)
            {
                double value = values[i];
                if (double.IsNaN(value)) continue;
                bool missing = false;
                for (int f = 0; f < k; f++)
                {
                    levels[f] = factors[f].GetLevelIndex(i);
                    if (levels[f] < 0) missing = true;
                }
                if (missing) continue;
                // Each observation counts in its own cell and in every margin over some factors.
                for (int mask = 0; mask < (1 << k); mask++)
                {
                    for (int f = 0; f < k; f++)
                        key[f] = (mask & (1 << f)) != 0 ? -1 : levels[f];
                    string name = string.Join(",", key);
                    Cell cell;
                    if (!cells.TryGetValue(name, out cell))
                        cells[name] = cell = new Cell();
                    cell.Add(value);
                }
            }
            // Balanced: every combination of levels holds the same number of observations.
            int combinations = 1;
            foreach (CategoricalVariable factor in factors)
                combinations *= factor.Scale.Count;
            int[] index = new int[k];
            isBalanced = true;
            observationsPerCell = -1;
            for (int c = 0; c < combinations; c++)
            {
                int rest = c;
                for (int f = 0; f < k; f++)
                {
                    index[f] = rest % factors[f].Scale.Count;
                    rest /= factors[f].Scale.Count;
                }
                Cell cell;
                int count = cells.TryGetValue(string.Join(",", index), out cell) ? cell.Count : 0;
                if (observationsPerCell < 0)
                    observationsPerCell = count;
                else if (count != observationsPerCell)
                    isBalanced = false;
            }
            if (observationsPerCell < 0)
                observationsPerCell = 0;
        }

        /// <summary>Gets whether every combination of levels holds the same number of observations.</summary>
        public bool IsBalanced
        {
            get { return isBalanced; }
        }

        /// <summary>Gets the number of observations in each cell of a balanced array.</summary>
        public int ObservationsPerCell
        {
            get { return observationsPerCell; }
        }

        /// <summary>
        /// Gets the cell of the given levels, one for each factor; <see cref="Cell.All"/> takes
        /// a factor over all its levels. A combination without observations gives an empty cell.
        /// </summary>
        public Cell this[params object[] levels]
        {
            get
            {
                if (levels == null || levels.Length != factors.Length)
                    throw new ArgumentException("levels");
                int[] key = new int[levels.Length];
                for (int f = 0; f < levels.Length; f++)
                {
                    key[f] = ReferenceEquals(levels[f], Cell.All) ? -1 : factors[f].Scale.IndexOf(levels[f]);
                    if (key[f] < -1 || (key[f] == -1 && !ReferenceEquals(levels[f], Cell.All)))
                        throw new ArgumentOutOfRangeException("levels");
                }
                Cell cell;
                return cells.TryGetValue(string.Join(",", key), out cell) ? cell : new Cell();
            }
        }
    }

    /// <summary>
    /// A cell of a <see cref="CellArray"/>: the count, sum and sum of squares of its values.
    /// </summary>
    public class Cell
    {
        /// <summary>Stands for all the levels of a factor when a cell is looked up.</summary>
        public static readonly object All = new object();

        private int count;
        private double sum, sumOfSquares;

        internal void Add(double value)
        {
            count++;
            sum += value;
            sumOfSquares += value * value;
        }

        /// <summary>Gets the number of values in the cell.</summary>
        public int Count { get { return count; } }

        /// <summary>Gets the sum of the values.</summary>
        public double Sum { get { return sum; } }

        /// <summary>Gets the sum of the squares of the values.</summary>
        public double SumOfSquares { get { return sumOfSquares; } }

        /// <summary>Gets the mean of the values, or NaN for an empty cell.</summary>
        public double Mean { get { return count == 0 ? double.NaN : sum / count; } }
    }
}
