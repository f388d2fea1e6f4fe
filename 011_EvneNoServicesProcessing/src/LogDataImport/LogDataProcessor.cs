using System;
using System.Collections.Generic;
using EvneNo.Server.Data;
using EvneNo.Server.Data.Matches;
using EvneNo.Server.Data.Processing;

namespace EvneNo.Services.Processing.LogDataImport
{
	/// <summary>
	/// A log row read from an uploaded log file.
	/// </summary>
	internal class ImportData
	{
		public ImportData()
		{
			LogType = new NameIdPair();
		}

		public string Timestamp { get; set; }

		public NameIdPair LogType { get; private set; }

		public string Message { get; set; }
	}

	/// <summary>
	/// Reads the log rows of an uploaded log file, leaving out the excluded messages.
	/// </summary>
	internal abstract class LogDataProcessor : IDataProcessor<ImportData>
	{
		private List<string> excludes;

		public abstract DataProcessorResult GetValues(ref ImportData data);

		public void SetExcludes(List<string> excludes)
		{
			this.excludes = excludes;
		}

		public bool IsExcluded(string message)
		{
			return excludes != null && message != null && excludes.Exists(e => string.Equals(e, message, StringComparison.CurrentCultureIgnoreCase));
		}

		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}

		protected virtual void Dispose(bool disposing)
		{
		}
	}
}
