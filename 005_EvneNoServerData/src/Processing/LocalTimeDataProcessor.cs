/*
 * Replaces a column's UTC time with local time, one row at a time, through the processor
 * interface; Initialize has nothing to prepare.
 */
using System;
using System.Runtime.Serialization;

namespace EvneNo.Server.Data.Processing
{
	/// <summary>
	/// Shows a time column, stored in UTC, in local time.
	/// </summary>
	[DataContract(Namespace = "http://www.evneno.com/Services/Console")]
	public class LocalTimeDataProcessor : IDataProcessor
	{
		public LocalTimeDataProcessor(string columnName)
		{
			ColumnName = columnName;
		}

		[DataMember]
		public string ColumnName { get; private set; }

		public void Initialize()
		{
		}

		public void Process(IDataProviderForProcessor provider)
		{
			var value = provider[ColumnName];
			// A value that is not a DateTime, such as DBNull, is left as it is. ToLocalTime treats
			// a DateTime of Unspecified kind as UTC.
			if (value is DateTime)
				provider[ColumnName] = ((DateTime)value).ToLocalTime();
		}
	}
}
