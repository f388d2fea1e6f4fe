/*
 * Replaces a missing or empty file owner in the processed row with "N/A" and leaves any non-empty
 * owner untouched. The column name is read once from PublicDataSet in the static constructor, and
 * Initialize has nothing to prepare.
 */
using System;

namespace EvneNo.Server.Data.Matches
{
    [System.Runtime.Serialization.DataContractAttribute(Namespace = "http://www.evneno.com/Services/Console")]
    public class FileOwnerDataProcessor : Processing.IDataProcessor
    {
        private static readonly string FileOwnerColumn;
        static FileOwnerDataProcessor()
        {
            var data = new Processing.PublicDataSet();
            FileOwnerColumn = data.MatchData.FileOwnerColumn.ColumnName;
        }

        public void Initialize()
        {
        }

        public void Process(Processing.IDataProviderForProcessor provider)
        {
            var owner = provider[FileOwnerColumn] as string;
            if (string.IsNullOrEmpty(owner))
                provider[FileOwnerColumn] = "N/A";
        }
    }
}
