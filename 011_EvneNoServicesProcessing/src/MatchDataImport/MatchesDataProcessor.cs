/*
 * Holds the match import types. ExcludeMatcher tests a record against one exclusion rule, and
 * every criterion it was built with has to match. IMatchesDataProcessor extends the GetValues
 * reader over ImportData with an exclusion check, orphaned action retrieval, current location and
 * data version access, and an Initialize step. InternalLocationType enumerates location kinds.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using EvneNo.Server.Data;
using EvneNo.Server.Data.SqlBuilder;

namespace EvneNo.Services.Processing.MatchDataImport
{
    /// <summary>
    /// Each criterion left null or empty at construction is ignored by IsMatch, but the processed
    /// flag is always compared.
    /// </summary>
    internal class ExcludeMatcher
    {
        /// <summary>
        /// Type lists become dictionaries used as sets, and the int values are unused. ToDictionary
        /// throws ArgumentException if a list names the same type twice, and keys compare
        /// case-sensitively.
        /// </summary>
        public ExcludeMatcher(String match, List<string> matchTypes, String location, List<string> locationFileTypes, Boolean locProcessed)
        {
            if (!String.IsNullOrEmpty(match))
                matchMatcher = new WildcardMatcher(match);

            if (matchTypes != null && matchTypes.Count > 0)
                matchTypesMatcher = matchTypes.ToDictionary(type => type, type => 0);

            if (!String.IsNullOrEmpty(location))
                locationMatcher = new WildcardMatcher(location);

            if (locationFileTypes != null && locationFileTypes.Count > 0)
                locationFileTypesMatcher = locationFileTypes.ToDictionary(type => type, type => 0);

            this.locProcessed = locProcessed;
        }

        private WildcardMatcher matchMatcher;

        private WildcardMatcher locationMatcher;

        private Dictionary<string, int> matchTypesMatcher;

        private Dictionary<string, int> locationFileTypesMatcher;

        private bool locProcessed;

        /// <summary>
        /// Checks the processed flag, match type, location file type, match pattern and location
        /// pattern in that order, and returns false at the first failure. A configured criterion
        /// fails on null or empty input. For example, a rule built with types ["a"] rejects a
        /// record whose matchType is empty, even when the rest fits.
        /// </summary>
        public Boolean IsMatch(String match, String matchType, String location, String locationFileType, Boolean locProcessed)
        {
            // A rule built with false never matches processed locations, and one built with true
            // never matches unprocessed ones.
            if (this.locProcessed != locProcessed)
                return false;

            if (matchTypesMatcher != null)
                if (String.IsNullOrEmpty(matchType))
                    return false;
                else if (!matchTypesMatcher.ContainsKey(matchType))
                    return false;

            if (locationFileTypesMatcher != null)
                if (String.IsNullOrEmpty(locationFileType))
                    return false;
                else if (!locationFileTypesMatcher.ContainsKey(locationFileType))
                    return false;

            if (matchMatcher != null)
                if (String.IsNullOrEmpty(match))
                    return false;
                else if (!matchMatcher.IsMatch(match))
                    return false;

            if (locationMatcher != null)
                if (String.IsNullOrEmpty(location))
                    return false;
                else if (!locationMatcher.IsMatch(location))
                    return false;

            return true;
        }
    }

    #region processing data objects

    internal interface IMatchesDataProcessor : IDataProcessor<ImportData>, IDisposable
    {
        Boolean IsExcluded(ImportData data, String location, Boolean locProcessed);

        IEnumerable<ActionFullImportData> GetOrphanedActions();

        LocationImportData CurrentLocation
        {
            get;
        }

        int DataVersion
        {
            get;
        }

        /// <summary>
        /// Initializes the specified match import reader.
        /// </summary>
        /// <returns></returns>
        Details Initialize();
    }
    #endregion

    #region location type enum

    internal enum InternalLocationType
    {
        None,
        WinMail,
        WinMailAttach,
        OutlookMail,
        OutlookMailAttach,
        Ps,
        Firefox,
        Reg,
        ArchiveFile,
        File,
        RecMoved,
        MdbFile,
        WebUrl,
        Dbs,
        ThunderbirdMail,
        ThunderbirdMailAttach,
        MboxMail,
        MboxMailAttach
    }
    #endregion
}
