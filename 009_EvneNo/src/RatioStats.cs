/*
 * Counts events and alternative events with Interlocked, so several threads may call Inc and
 * IncAlt at once. ToString gives the alternative count first, e.g. 2 retries of 10 items as
 * "2/10".
 */
using System.Threading;

namespace EvneNo
{
    /// <summary>
    /// Counts events and alternative events (e.g. items and their retries).
    /// </summary>
    public class RatioStats
    {
        private int count;
        private int altCount;

        public void Reset()
        {
            // Each counter is reset on its own, so an increment that lands between the two
            // exchanges stays in its counter.
            Interlocked.Exchange(ref count, 0);
            Interlocked.Exchange(ref altCount, 0);
        }

        public void Inc()
        {
            Interlocked.Increment(ref count);
        }

        public void IncAlt()
        {
            Interlocked.Increment(ref altCount);
        }

        public override string ToString()
        {
            return string.Format("{0}/{1}", altCount, count);
        }
    }
}
