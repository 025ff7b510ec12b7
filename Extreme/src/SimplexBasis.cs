namespace Extreme
{
    using System;
    using Extreme.Mathematics;
    using Extreme.Mathematics.LinearAlgebra;

    /// <summary>
    /// A basis of the simplex method: which variable is basic at each position, the states of
    /// the others, and a factorization that solves with the basis matrix (FTRAN, Ftran) and its
    /// transpose (BTRAN, Btran), updated column by column (Update) and refactorized when the updates
    /// reach their limit.
    /// </summary>
    internal abstract class SimplexBasis : BasisVariableStates
    {
        /// <summary>The simplex method that owns the basis.</summary>
        protected RevisedSimplex ama;
        int[] head;
        DenseVector weights;
        int updateCount, updateLimit = 100;
        bool stale = true;

        protected SimplexBasis(RevisedSimplex linearProgram)
        {
            ama = linearProgram;
            int m = linearProgram.get_RowCount();
            head = new int[m];
            weights = Vector.Create(m, i => 1.0);
        }

        /// <summary>
        /// Takes over the basic variables, states and weights of another basis.
        /// </summary>
        public virtual void CopyFrom(SimplexBasis oldBasis)
        {
            head = (int[])oldBasis.head.Clone();
            ((BasisVariableStates)this).O = (SimplexVariableStatus[])((BasisVariableStates)oldBasis).O.Clone();
            weights = oldBasis.weights.ToDenseVector();
            stale = true;
        }

        /// <summary>The number of basic variables (rows).</summary>
        public int get_RowCount()
        {
            return head.Length;
        }

        /// <summary>The variable that is basic at position <paramref name="position"/>.</summary>
        public int GetBasicVariable(int position)
        {
            return head[position];
        }

        /// <summary>
        /// Reorders the basic positions after a factorization whose column permutation is
        /// <paramref name="columnPermutation"/>: the variable at position k moves to position q[k].
        /// </summary>
        protected void PermutePositions(Permutation columnPermutation)
        {
            int[] oldHead = (int[])head.Clone();
            double[] w = weights.StorageArray;
            double[] oldWeights = (double[])w.Clone();
            for (int k = 0; k < head.Length; k++)
            {
                head[columnPermutation[k]] = oldHead[k];
                w[columnPermutation[k]] = oldWeights[k];
            }
        }

        /// <summary>
        /// The weights of the rows for dual steepest-edge pricing (<see cref="NS"/>): 1 for each row
        /// of the slack basis (the squared norms of its inverse's rows), moved with the positions
        /// when the factorization reorders them. <see cref="IAB"/> prices with <see cref="HS"/> and
        /// does not update them.
        /// </summary>
        public DenseVector get_DualWeights()
        {
            return weights;
        }

        /// <summary>Whether the last factorization found the basis matrix singular.</summary>
        public abstract bool get_IsSingular();

        /// <summary>
        /// Repairs a singular basis: the slacks become the basis; the structural variables that
        /// were basic become nonbasic (the simplex method then places them at a bound).
        /// </summary>
        public virtual void RepairWithSlacks()
        {
            SimplexVariableStatus[] states = ((BasisVariableStates)this).O;
            int n = states.Length - head.Length;
            for (int k = 0; k < head.Length; k++)
            {
                if (head[k] < n)
                    states[head[k]] = SimplexVariableStatus.AB;
                head[k] = n + k;
                states[n + k] = SimplexVariableStatus.O;
                weights[k] = 1.0;
            }
            stale = true;
        }

        /// <summary>A figure of the factorization (the basis's own).</summary>
        public abstract int Z();

        /// <summary>
        /// Records that the basic variable at position <paramref name="position"/> was replaced by
        /// the column whose transformed column is <paramref name="a"/>; returns true when the
        /// factorization must be computed anew instead.
        /// </summary>
        public abstract bool Update(int position, Vector a);

        /// <summary>Factorizes the basis matrix.</summary>
        protected abstract void Factorize();

        /// <summary>FTRAN: solves B u = a.</summary>
        public abstract void Ftran(Vector a, Vector u);

        /// <summary>BTRAN: solves B' v2 = v.</summary>
        public abstract void Btran(Vector v, Vector v2);

        /// <summary>The number of updates allowed before the basis is factorized anew.</summary>
        public int get_UpdateLimit()
        {
            return updateLimit;
        }

        public void set_UpdateLimit(int value)
        {
            updateLimit = value;
        }

        /// <summary>
        /// Lowers the update limit to <paramref name="limit"/> when that is smaller.
        /// </summary>
        public void LowerUpdateLimit(int limit)
        {
            if (limit < updateLimit)
                updateLimit = limit;
        }

        /// <summary>The number of updates since the last factorization.</summary>
        public int get_UpdateCount()
        {
            return updateCount;
        }

        /// <summary>Counts an update.</summary>
        protected void CountUpdate()
        {
            updateCount++;
        }

        /// <summary>Starts counting the updates anew (after a factorization).</summary>
        protected void ResetUpdateCount()
        {
            updateCount = 0;
        }

        /// <summary>
        /// Drops the factorization: it is computed anew before the basis is next used.
        /// </summary>
        public void MarkStale()
        {
            stale = true;
        }

        internal bool IsStale
        {
            get { return stale; }
        }

        /// <summary>
        /// The slack basis: every slack basic, every structural variable nonbasic.
        /// </summary>
        internal void SetSlackBasis(SimplexVariableStatus[] states)
        {
            ((BasisVariableStates)this).O = states;
            int n = states.Length - head.Length;
            for (int k = 0; k < head.Length; k++)
            {
                head[k] = n + k;
                states[n + k] = SimplexVariableStatus.O;
                weights[k] = 1.0;
            }
            stale = true;
        }

        /// <summary>
        /// Makes <paramref name="variable"/> basic at <paramref name="position"/>.
        /// </summary>
        internal void SetBasic(int position, int variable)
        {
            head[position] = variable;
        }

        /// <summary>Factorizes the basis matrix.</summary>
        internal void Refactor()
        {
            Factorize();
            stale = false;
        }
    }
}
