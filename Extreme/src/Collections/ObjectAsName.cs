namespace Extreme.Collections
{
    /// <summary>
    /// The name of a vector made from a key of any type, such as the key of a data frame's
    /// column. A vector's name is text: the key's text.
    /// </summary>
    internal struct ObjectAsName<T>
    {
        private readonly T key;

        public ObjectAsName(T key)
        {
            this.key = key;
        }

        public override string ToString()
        {
            return key == null ? null : key.ToString();
        }

        public static implicit operator string(ObjectAsName<T> name)
        {
            return name.ToString();
        }
    }
}
