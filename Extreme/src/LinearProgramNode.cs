/*
 * Represents one branch-and-bound node for an integer linear program. SolveRelaxation first
 * applies the node's pending branch to the shared model, then solves it with a RevisedSimplex
 * borrowed from the pool and keeps the report. IsIntegral then records the integer variable
 * farthest from an integer, which GetChildren needs, so the call order is solve, then IsIntegral,
 * then GetChildren. Each child takes the parent's model and optimal value as its starting point.
 * CompareTo ranks nodes mainly by depth minus twice the fractional count.
 */
using System;
using System.Collections.Generic;

using Extreme.Mathematics;
using Extreme.Mathematics.Optimization;

namespace Extreme
{
    internal class LinearProgramNode : BranchAndBoundNode, IComparable<LinearProgramNode>
    {
        #region Private fields

        /// <summary>
        /// Branch to apply on the next solve; branchIndex -1 means none, as at the root.
        /// </summary>
        bool upBranch;
        int branchIndex, fractionalCount;

        FactorizationPool optimizerPool;
        /// <summary>
        /// Replaced by the branched model in SolveRelaxation, and null when Branch returns null.
        /// </summary>
        internal LinearProgramModel ano;

        LinearProgramSolutionReport solution;

        #endregion

        #region Constructors

        public LinearProgramNode(FactorizationPool pool, LinearProgramModel model)
            : base(0, double.NegativeInfinity)
        {
            optimizerPool = pool;
            ano = model;
            fractionalCount = int.MaxValue;
            branchIndex = -1;
            this.upBranch = false;
        }

        public LinearProgramNode(LinearProgramNode parent, int depth, int count, int index, bool up)
            : base(depth, parent.solution.OptimalValue)
        {
            optimizerPool = parent.optimizerPool;
            ano = parent.ano;
            fractionalCount = count;
            branchIndex = index;
            this.upBranch = up;
        }

        #endregion

        #region Public Properties

        /// <summary>
        /// Fraction is the distance to the nearest integer, so 2.3 and 2.7 both give 0.3, and the
        /// largest possible is 0.5. Ties keep the first variable found. If all values are whole,
        /// this returns 0 with index -1. Needs a solved report.
        /// </summary>
        public double LargestFraction(out int index, out int count)
        {
            Vector values = solution.Result;
            double maxFraction = 0d;
            index = -1;
            count = 0;
            int variable;
            double value, fraction;
            foreach (var n in ano.IntegerVariables)
            {
                variable = n;
                value = values[variable];
                fraction = Math.Min(value - Math.Floor(value), Math.Ceiling(value) - value);
                if (fraction > 0d)
                {
                    count++;
                    if (fraction > maxFraction)
                    {
                        maxFraction = fraction;
                        index = variable;
                    }
                }
            }
            return maxFraction;
        }

        public LinearProgramSolutionReport get_Solution()
        {
            return solution;
        }

        #endregion

        #region Methods

        public override double get_ObjectiveValue()
        {
            return solution == null ? double.NaN : solution.OptimalValue;
        }

        public override double SolveRelaxation()
        {
            // The branch is applied here, lazily, to the model inherited from the parent.
            if (branchIndex >= 0)
                ano = ano.Branch(branchIndex, this.upBranch);
            if (ano == null)
            {
                solution = null;
                return double.NaN;
            }
            // The report is read before the optimizer is cleared below.
            RevisedSimplex optimizer = optimizerPool.Take();
            optimizer.set_Model(ano);
            try
            {
                OptimizationModelStatus modelStatus = optimizer.dtd();
                solution = (LinearProgramSolutionReport)optimizer.SolutionReport;
            }
            catch (ArithmeticException)
            {
                // NaN marks a failed solve, as it does for a null model.
                return double.NaN;
            }
            // Before a borrowed optimizer goes back to the pool, its model is released and
            // replaced with EmptyLinearProgram.Instance.
            if (!optimizer.bql)
            {
                optimizer.get_Basis().MarkStale();
                optimizer.set_Model(EmptyLinearProgram.Instance);
                optimizer.bql = true;
            }
            optimizerPool.Return(optimizer);
            return solution.OptimalValue;
        }

        public override bool IsIntegral
        {
            get
            {
                if (ano == null)
                    return false;
                // Reading this property also sets the branch variable and fractional count that GetChildren
                // later uses.
                double k = LargestFraction(out branchIndex, out fractionalCount);
                // Values within 1e-7 of an integer count as integral.
                return Math.Abs(k) <= 1e-7;
            }
        }

        public override bool IsOptimal
        {
            get { return solution != null && solution.ModelStatus == OptimizationModelStatus.Optimal; }
        }

        public override IEnumerable<BranchAndBoundNode> GetChildren()
        {
            bool branchDown;
            // Both children branch on the same variable. The first gets the up flag equal to
            // ano.amn[branchIndex] <= 0, and the second gets the opposite.
            yield return new LinearProgramNode(this, get_Depth() + 1, fractionalCount, branchIndex, branchDown = ano.amn[branchIndex] <= 0d);
            yield return new LinearProgramNode(this, get_Depth() + 1, fractionalCount, branchIndex, !branchDown);
        }

        #endregion
        #region IComparable<LinearProgramNode> Members

        public override int CompareTo(BranchAndBoundNode other)
        {
            LinearProgramNode os = (LinearProgramNode)other;
            // Returning -1 ranks this node first. With score depth minus twice the count, depth 5
            // with count 1 scores 3 and beats depth 2 with count 0, which scores 2.
            if (get_Depth() - 2 * fractionalCount > other.get_Depth() - 2 * os.fractionalCount)
                return -1;
            if (get_Depth() - 2 * fractionalCount < other.get_Depth() - 2 * os.fractionalCount)
                return 1;
            // With equal scores, a node more than 2 levels deeper comes first.
            if (get_Depth() > other.get_Depth() + 2)
                return -1;
            if (get_Depth() + 2 < other.get_Depth())
                return 1;
            int k = base.CompareTo(other);
            if (k != 0)
                return k;
            // Unsolved siblings still share the parent's model. Since > binds tighter than ^, the
            // result is -1 when exactly one of upBranch and amn > 0 holds.
            if (object.ReferenceEquals(ano, os.ano))
            {
                return this.upBranch ^ ano.amn[branchIndex] > 0d ? -1 : 1;
            }
            return 0;
        }

        int IComparable<LinearProgramNode>.CompareTo(LinearProgramNode other)
        {
            return this.CompareTo(other);
        }

        #endregion
    }
}
