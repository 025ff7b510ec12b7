namespace Extreme
{
    internal abstract class BS
    {
        internal WR anq;

        /// <summary>
        /// Derived classes supply O and V.
        /// </summary>
        public abstract BS O();
        public abstract void V();

        protected BS(WR model)
        {
            anq = model;
        }
        public WR get_Z()
        {
            return anq;
        }
        /// <summary>
        /// Replaces the model and then runs V on it.
        /// </summary>
        internal void V(WR model)
        {
            anq = model;
            this.V();
        }


    }
}
