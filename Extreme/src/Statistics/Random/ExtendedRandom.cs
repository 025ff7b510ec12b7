using System;

namespace Extreme.Statistics.Random
{
    /// <summary>
    /// A random number generator built on 32-bit outputs; the base of the library's generators.
    /// </summary>
    public abstract class ExtendedRandom : System.Random
    {
        /// <summary>The next 32 random bits.</summary>
        protected abstract uint NextUInt32();

        protected override double Sample()
        {
            // 53 random bits: 27 from one output and 26 from the next.
            uint a = NextUInt32() >> 5, b = NextUInt32() >> 6;
            return (a * 67108864.0 + b) * (1.0 / 9007199254740992.0);
        }

        public override int Next()
        {
            return (int)(NextUInt32() >> 1);
        }

        public override int Next(int maxValue)
        {
            if (maxValue < 0)
                throw new ArgumentOutOfRangeException("maxValue");
            return (int)(Sample() * maxValue);
        }

        public override int Next(int minValue, int maxValue)
        {
            if (minValue > maxValue)
                throw new ArgumentOutOfRangeException("minValue");
            return minValue + (int)(Sample() * ((long)maxValue - minValue));
        }

        public override void NextBytes(byte[] buffer)
        {
            for (int i = 0; i < buffer.Length; i++)
                buffer[i] = (byte)(NextUInt32() >> 24);
        }

        /// <summary>
        /// A generator that draws from this one and may be used from several threads at once.
        /// </summary>
        public ExtendedRandom AsParallel()
        {
            return new SynchronizedRandom(this);
        }

        sealed class SynchronizedRandom : ExtendedRandom
        {
            readonly ExtendedRandom source;

            public SynchronizedRandom(ExtendedRandom source)
            {
                this.source = source;
            }

            protected override uint NextUInt32()
            {
                lock (source)
                    return source.NextUInt32();
            }
        }
    }
}
