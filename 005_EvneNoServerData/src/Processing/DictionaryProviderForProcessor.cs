/*
 * Dictionary-backed processor input whose names match case-insensitively; reading a name that was
 * never set throws KeyNotFoundException from the dictionary indexer, while setting one adds or
 * replaces it.
 */
using System;
using System.Collections.Generic;

namespace EvneNo.Server.Data.Processing
{
	public class DictionaryProviderForProcessor : IDataProviderForProcessor
	{
		public DictionaryProviderForProcessor()
		{
			Values = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase); // column names compare as in SQL
		}

		public Dictionary<string, object> Values { get; private set; }
		public object this[string name]
		{
			get { return Values[name]; }
			set { Values[name] = value; }
		}
	}
}
