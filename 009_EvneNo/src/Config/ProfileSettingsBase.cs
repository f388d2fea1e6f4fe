/*
 * Settings base whose setters pass writes through SetValue, which flags the object Modified on a
 * real change.
 */
using System;
using System.Runtime.Serialization;

namespace EvneNo.Config
{
    [DataContract]
    public class ProfileSettingsBase
    {
        protected void SetValue<T>(string name, ref T value, T newValue)
        {
            // Both values null, or Equals returning true, counts as no change.
            if ((value == null && newValue == null) || (value != null && value.Equals(newValue)))
            {
                return;
            }

            value = newValue;
            if (!Modified)
                Modified = true;

        }

        public virtual bool Modified { get; set; }
    }
}
