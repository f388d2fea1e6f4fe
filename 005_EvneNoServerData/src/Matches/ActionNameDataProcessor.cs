/*
 * Derives a readable action name for each processed row from its integer action type and writes it
 * back into the same row. Column names are read once in the static constructor, and Initialize
 * must run before Process because it creates the generator.
 */
using System;

namespace EvneNo.Server.Data.Matches
{
    [System.Runtime.Serialization.DataContractAttribute(Namespace = "http://www.evneno.com/Services/Console")]
    public class ActionNameDataProcessor : Processing.IDataProcessor
    {
        private static readonly string ActionNameColumn;
        private static readonly string ActionTypeColumn;

        static ActionNameDataProcessor()
        {
            var data = new Processing.PublicDataSet();
            ActionNameColumn = data.MatchData.ActionNameColumn.ColumnName;
            ActionTypeColumn = data.MatchData.ActionTypeColumn.ColumnName;

        }
        private MatchActionNamesGenerator generator;

        public void Initialize()
        {
            generator = new MatchActionNamesGenerator();
        }

        public void Process(Processing.IDataProviderForProcessor provider)
        {
            var value = provider[ActionTypeColumn];
            // A missing action type gives an empty name, so the column is never left holding a
            // stale value.
            if (value == null)
            {
                provider[ActionNameColumn] = string.Empty;
                return;
            }
            // The unboxing cast requires the column to hold a boxed int.
            provider[ActionNameColumn] = generator.GetNameForType((int)value);

        }
    }
}
