namespace Extreme.Collections
{
    /// <summary>
    /// Specifies the direction in which a nearest key is looked for.
    /// </summary>
    public enum Direction
    {
        /// <summary>The nearest key at or after the key.</summary>
        Forward,
        /// <summary>The nearest key at or before the key.</summary>
        Backward
    }
}
