using System.Threading;

namespace EvneNo
{
    /// <summary>
    /// A flag that one thread sets and others read.
    /// </summary>
    public class SignalEvent
    {
        private int isSet;

        public bool IsSet
        {
            get { return Thread.VolatileRead(ref isSet) != 0; }
        }

        public void Set()
        {
            Interlocked.Exchange(ref isSet, 1);
        }

        public void Reset()
        {
            Interlocked.Exchange(ref isSet, 0);
        }
    }
}
