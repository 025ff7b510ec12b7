namespace Extreme
{
    internal abstract class BS
    {
        internal LinearProgramModel anq;

        /// <summary>
        /// Derived classes supply O and V.
        /// </summary>
        public abstract BS O();
        public abstract void V();

        protected BS(LinearProgramModel model)
        {
            anq = model;
        }
        public LinearProgramModel get_Z()
        {
            return anq;
        }
        /// <summary>
        /// Replaces the model and then runs V on it.
        /// </summary>
        internal void V(LinearProgramModel model)
        {
            anq = model;
            this.V();
        }


    }
}
