namespace Extreme
{
    using System;
    using System.Collections.Generic;

    /// <summary>
    /// A node of a branch-and-bound search: its depth and the bound its parent gave it. Nodes
    /// with the smaller bound come first.
    /// </summary>
    internal abstract class BranchAndBoundNode : IComparable<BranchAndBoundNode>
    {
        int depth;
        double bound;

        protected BranchAndBoundNode(int depth, double bound)
        {
            this.depth = depth;
            this.bound = bound;
        }

        /// <summary>The depth of the node in the search tree.</summary>
        public int get_Depth()
        {
            return depth;
        }

        /// <summary>The node's objective value; before it is solved, its bound.</summary>
        public virtual double get_ObjectiveValue()
        {
            return bound;
        }

        /// <summary>Solves the node's relaxation and returns its objective value.</summary>
        public abstract double SolveRelaxation();

        /// <summary>Whether the solution satisfies the integrality conditions.</summary>
        public abstract bool IsIntegral { get; }

        /// <summary>Whether the node has an optimal solution.</summary>
        public abstract bool IsOptimal { get; }

        /// <summary>The child nodes.</summary>
        public abstract IEnumerable<BranchAndBoundNode> GetChildren();

        public virtual int CompareTo(BranchAndBoundNode other)
        {
            if (bound < other.bound)
                return -1;
            if (bound > other.bound)
                return 1;
            return 0;
        }
    }
}
