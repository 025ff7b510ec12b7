namespace Extreme
{
    /// <summary>
    /// The states of the variables of a simplex basis, one per column (the structural columns
    /// followed by the slacks).
    /// </summary>
    internal abstract class BasisVariableStates
    {
        internal SimplexVariableStatus[] O;

        /// <summary>
        /// The state of variable <paramref name="variable"/>.
        /// </summary>
        public SimplexVariableStatus GetState(int variable)
        {
            return O[variable];
        }
    }
}
