using System.Collections.Generic;


namespace Extreme
{
    /// <summary>
    /// A pool of factorizations. The first request gets the initial one, and later requests take
    /// pooled ones or copies.
    /// </summary>
    internal class FactorizationPool
    {
        RevisedSimplex initialFactorization;

        bool initialAvailable;

        Stack<RevisedSimplex> available = new Stack<RevisedSimplex>();

        List<RevisedSimplex> allFactorizations = new List<RevisedSimplex>();

        public FactorizationPool(RevisedSimplex factorization)
        {
            initialFactorization = factorization;
            initialAvailable = true;
            allFactorizations.Add(factorization);
        }
        
        /// <summary>
        /// Pops..
        /// </summary>
        public RevisedSimplex Take()
        {
            lock (available)
            {
                if (initialAvailable)
                {
                    initialAvailable = false;
                    return initialFactorization;
                }
                // One entry always stays on the stack, so a copy is made from it instead of
                // emptying the pool. When the initial one has been handed out and nothing has been
                // returned yet, a copy of the initial one is made.
                if (available.Count > 1)
                    return available.Pop();
                if (available.Count == 0)
                {
                    var initialCopy = initialFactorization.CopySettings();
                    allFactorizations.Add(initialCopy);
                    return initialCopy;
                }
                var top = available.Pop();
                var copy = top.CopySettings();
                // Every copy is recorded in allFactorizations, so that list holds all the
                // factorizations this pool has created.
                allFactorizations.Add(copy);
                available.Push(top);
                return copy;
            }
        }
        
        /// <summary>
        /// Returns a factorization to the pool; the same one must not be returned twice.
        /// </summary>
        public void Return(RevisedSimplex op2)
        {
            lock (available)
            {
                available.Push(op2);
            }
        }
    }
}
