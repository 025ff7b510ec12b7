namespace Extreme
{
    internal abstract class LinearProgramTransformation
    {
        internal LinearProgramModel anq;

        /// <summary>
        /// Derived classes supply Apply and Undo.
        /// </summary>
        public abstract LinearProgramTransformation Apply();
        public abstract void Undo();

        protected LinearProgramTransformation(LinearProgramModel model)
        {
            anq = model;
        }
        public LinearProgramModel get_Model()
        {
            return anq;
        }
        /// <summary>
        /// Replaces the model and then runs Undo on it.
        /// </summary>
        internal void Undo(LinearProgramModel model)
        {
            anq = model;
            this.Undo();
        }


    }
}
