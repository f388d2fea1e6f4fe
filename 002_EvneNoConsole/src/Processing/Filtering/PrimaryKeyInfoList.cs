/*
 * Caches PrimaryKeyInfo objects by Guid and drops stale entries when they are read. The indexer's
 * getter returns null for an unknown id; when the stored entry's IsValid is false, it removes that
 * entry and returns null, so later reads also miss. The setter rejects null and overwrites any
 * entry already stored under the id.
 */
using System;
using System.Collections.Generic;

namespace EvneNo.Console.Processing.Filtering
{
    public class PrimaryKeyInfoList
    {
        #region Constructor

        public PrimaryKeyInfoList()
        {
            List = new Dictionary<Guid, PrimaryKeyInfo>();
        }

        #endregion

        #region Properties

        public PrimaryKeyInfo this[Guid id]
        {
            get
            {
                if (!List.ContainsKey(id))
                    return null;
                var info = List[id];
                if (!info.IsValid)
                {
                    List.Remove(id);
                    return null;
                }

                return info;
            }

            set
            {
                if (value == null)
                    throw new ArgumentNullException("value", "value is null.");

                List[id] = value;
            }
        }

        /// <summary>
        /// Reads made directly through this dictionary skip the IsValid check and the removal that
        /// the indexer performs.
        /// </summary>
        public Dictionary<Guid, PrimaryKeyInfo> List { get; private set; }

        #endregion
    }
}
