using System;

namespace EvneNo
{
    /// <summary>
    /// Tells whether a number of minutes has passed since it was created or refreshed.
    /// </summary>
    public class Expiration
    {
        private readonly TimeSpan validity;
        private DateTime expires;

        public Expiration(int minutes)
        {
            validity = TimeSpan.FromMinutes(minutes);
            Refresh();
        }

        public bool IsValid
        {
            get { return DateTime.UtcNow < expires; }
        }

        public void Refresh()
        {
            expires = DateTime.UtcNow + validity;
        }
    }
}
