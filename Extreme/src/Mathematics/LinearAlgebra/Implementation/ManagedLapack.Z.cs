/*
 * Holds a single Int64 size limit: passing managedOnly = true sets Limit to Int64.MaxValue so no
 * size can exceed it, otherwise Limit gets the default of 100.
 */
using System;

namespace Extreme.Mathematics.LinearAlgebra.Implementation
{
    public sealed partial class ManagedLapack
    {
        #region Auxilary LAPACK functions
        internal struct SizeThreshold
        {
            internal const Int64 DefaultLimit =
                100L;

            public Int64 Limit;

            public SizeThreshold(Boolean managedOnly)
            {
                if (managedOnly)
                {
                    Limit = Int64.MaxValue;
                }

                else
                {
                    Limit = DefaultLimit;
                }
            }
        }
        #endregion
    }
}
