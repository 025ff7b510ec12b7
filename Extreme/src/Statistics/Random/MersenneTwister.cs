using System;

namespace Extreme.Statistics.Random
{
    /// <summary>
    /// The Mersenne Twister MT19937 generator (period 2^19937 - 1).
    /// </summary>
    public class MersenneTwister : ExtendedRandom
    {
        const int N = 624, M = 397;
        readonly uint[] state = new uint[N];
        int index;

        /// <summary>A generator seeded from the clock.</summary>
        public MersenneTwister()
            : this(Environment.TickCount)
        {
        }

        public MersenneTwister(int seed)
        {
            state[0] = (uint)seed;
            for (int i = 1; i < N; i++)
                state[i] = 1812433253u * (state[i - 1] ^ (state[i - 1] >> 30)) + (uint)i;
            index = N;
        }

        protected override uint NextUInt32()
        {
            if (index >= N)
            {
                for (int i = 0; i < N; i++)
                {
                    uint y = (state[i] & 0x80000000u) | (state[(i + 1) % N] & 0x7fffffffu);
                    state[i] = state[(i + M) % N] ^ (y >> 1) ^ ((y & 1u) != 0 ? 0x9908b0dfu : 0u);
                }
                index = 0;
            }
            uint z = state[index++];
            z ^= z >> 11;
            z ^= (z << 7) & 0x9d2c5680u;
            z ^= (z << 15) & 0xefc60000u;
            z ^= z >> 18;
            return z;
        }
    }
}
