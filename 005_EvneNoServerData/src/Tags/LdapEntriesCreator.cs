/*
 * Keeps every DirectoryEntry opened from search results so that one Dispose call releases them
 * all. Remove releases a single tracked entry early.
 */
using System;
using System.Collections.Generic;
using System.DirectoryServices;

namespace EvneNo.Server.Data.Tags
{
    class LdapEntriesCreator:IDisposable
    {
        private List<DirectoryEntry> entries = new List<DirectoryEntry>();
        
        public DirectoryEntry NewEntry(System.DirectoryServices.SearchResult result)
        {
            DirectoryEntry entry = result.GetDirectoryEntry();
            entries.Add(entry);
            return entry;
        }

        #region IDisposable Members

        public void Dispose()
        {
            foreach (var entry in entries)
            {
                entry.Dispose();
            }

            // Clearing the list stops a second Dispose from disposing the same entries again.
            entries.Clear();
        }

        public void Remove(DirectoryEntry directoryEntry)
        {
            // An entry that was not created here is neither disposed nor removed.
            DirectoryEntry entry = entries.Find(m => m.Equals(directoryEntry));
            if (entry != null)
            {
                entry.Dispose();
                entries.Remove(entry);
            }
        }


        #endregion
    }
}
