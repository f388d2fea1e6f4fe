/*
 * Masks the match text of each processed row according to its match type. Initialize must run
 * first, because it loads the name-to-mask table from MatchTypeNames. Process then looks up the
 * row's match type and rewrites the match column through MatchTypeNames.Mask.
 */
using System;
using System.Collections.Generic;

namespace EvneNo.Server.Data.Matches
{
    [System.Runtime.Serialization.DataContractAttribute(Namespace = "http://www.evneno.com/Services/Console")]
    public class MaskDataProcessor : Processing.IDataProcessor
    {
        private static readonly string MatchTypeColumn; 
        private static readonly string MatchColumn;
        static MaskDataProcessor()
        {
            var data = new Processing.PublicDataSet();
            MatchTypeColumn = data.MatchData.MatchTypeColumn.ColumnName;
            MatchColumn = data.MatchData.MatchColumn.ColumnName;
        }

        private Dictionary<string, MaskType> list;

        public void Initialize()
        {
            list = MatchTypeNames.GetMaskTypes();
        }

        public void Process(Processing.IDataProviderForProcessor provider)
        {
            MaskType outType;

            // If the match type is not in the table, or maps to Nothing, the row is left
            // unchanged.
            if (!list.TryGetValue(provider[MatchTypeColumn] as string, out outType)) return;
            if (outType == MaskType.Nothing)
                return;
            provider[MatchColumn] = MatchTypeNames.Mask(provider[MatchColumn] as string, outType);
        }
    }
}
