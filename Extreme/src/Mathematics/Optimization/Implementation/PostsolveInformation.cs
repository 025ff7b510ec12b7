namespace Extreme
{
    /// <summary>
    /// One step of presolving: <see cref="Apply"/> changes the model, <see cref="Undo"/> maps the
    /// solution of the changed model back. Steps are undone in the reverse of their order.
    /// </summary>
    internal abstract class PostsolveInformation
    {
        /// <summary>
        /// The model the step changes.
        /// </summary>
        protected SparseLinearModel model;

        protected PostsolveInformation(SparseLinearModel model)
        {
            this.model = model;
        }

        /// <summary>
        /// Applies the step to the model and returns it.
        /// </summary>
        public abstract PostsolveInformation Apply();

        /// <summary>
        /// Restores the parts of the solution that the step removed.
        /// </summary>
        public abstract void Undo();
    }
}
