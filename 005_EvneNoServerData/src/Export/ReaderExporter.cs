/*
 * Runs the configured SQL inside a snapshot transaction and passes each row to a callback as an
 * array in column order, after the data processors have run over it. Exporters derive from it and
 * format each array.
 */
using System;
using System.Collections.Generic;
using System.Data;

using EvneNo.Server.Data.SqlBuilder;
using EvneNo.Server.Data.Processing;

namespace EvneNo.Server.Data.Export
{
    public class ReaderExporter
    {
        protected void Export(ExportConfig config, Action<object[]> action)
        {
            if (config == null)
                throw new ArgumentNullException("config", "config is null.");

            if (action == null)
                throw new ArgumentNullException("action", "action is null.");

            using (var db = new DataHelper())
            {
                // Snapshot isolation gives the whole read one consistent view of the data.
                db.BeginTransaction(IsolationLevel.Snapshot);
                using (var reader = new RowReader(new SqlSimpleClause(config.Sql), db))
                {
                    var dictionary = new DictionaryProviderForProcessor();

                    var processors = config.Processors;

                    if (processors != null)
                        foreach (var processor in processors)
                            processor.Initialize();

                    var keys = new List<string>();
                    var mappedKeys = new List<string>();

                    // Column indexes in ColumnsOrder pick the exported columns. Their names are
                    // seeded in the dictionary and translated through MapField into the keys read
                    // for each row.
                    foreach (int index in config.ColumnsOrder)
                    {
                        var key = reader.Reader.GetName(index);
                        dictionary.Values[key] = null;
                        keys.Add(key);

                        mappedKeys.Add(config.MapField(key));
                    }

                    int length = keys.Count;
                    // One array is reused for every row, so the callback must not keep it.
                    var values = new object[length];

                    while (reader.Read())
                    {
                        for (int i = 0; i < reader.Reader.FieldCount; ++i) // all columns: the processors read those not exported too
                            dictionary.Values[reader.Reader.GetName(i)] = reader.GetNValue(i);

                        if (processors != null)
                            foreach (var processor in processors)
                                processor.Process(dictionary);

                        for (int i = 0; i < length; ++i)
                        {
                            // Reads by mapped key, so a mapping can point a column at a value a
                            // processor wrote; null becomes an empty string.
                            var value = dictionary.Values[mappedKeys[i]];
                            if (value == null)
                                values[i] = string.Empty;
                            else
                                values[i] = value;
                        }

                        action(values);
                    }
                }
                // Commits only after every row has been passed to the callback.
                db.CommitTransaction();
            }
        }
    }
}
