/*
 * Imports one uploaded log file into the database. Initialize reads the upload's record, resolves
 * its user and endpoint, trims its type flags and picks a line processor for the stored file
 * format. Insert then filters each parsed entry by log type and flag and stores it through a
 * stored procedure. The fields set in Initialize are read by every Insert call, so Initialize must
 * run first, which the base Import ensures.
 */
using System;
using System.Collections.Generic;
using EvneNo.Server.Data;
using EvneNo.Server.Data.Matches;
using EvneNo.Server.Data.Processing;
using EvneNo.Server.Data.Security;
using EvneNo.Server.Data.ServiceJobs;
using EvneNo.Server.Data.SqlBuilder;
using EvneNo.Services.LogDataImport;

namespace EvneNo.Services.Processing.LogDataImport
{
	class LogDataImporter : DataImporter<LogDataProcessor, ImportData>
	{
		private class LogTypeInfo
		{
			public LogTypeInfo(string title, int flag)
			{
				Title = title;
				Flag = flag;
			}
			
			public string Title { get; private set; }
			public int Flag { get; private set; }
		}
		
		/// <summary>
		/// Lookups ignore case. Each name gets its own bit by position, so Error is 1, Info is 2,
		/// Debug is 4, and User Action, the tenth name, is 512.
		/// </summary>
		private static readonly Dictionary<string, LogTypeInfo> LogTypes = CreateLogTypes();
		
		private static Dictionary<string, LogTypeInfo> CreateLogTypes()
		{
			var result = new Dictionary<string, LogTypeInfo>(StringComparer.InvariantCultureIgnoreCase);
			string[] names = new[]{
				"Error",
				"Info",
				"Debug",
				
				"Search Result", 
				"Locations Containing Matches",
				
				"File Searched",
				"Location Searched",

				"Secure Item Skipped",
				"Location Skipped",
				
				"User Action"
			};
			for (int i = 0; i < names.Length; i++)
			{
				string logType = names[i];
				result[logType] = new LogTypeInfo(logType, 1 << i);
			}
			return result;
		}
		
		private const string SpInsertLogData = "Import_InsertLogData";
		
		IUploadConfig config;
		LogDataInfo info;
		int userId;
		int endpointId;
		
		NameToIdMap logTypesMap;

		public LogDataImporter(
			IUploadConfig config,
			IServiceProcessor processor,
			Guid? endpointGuid)
			: base(processor, endpointGuid)
		{
			this.config = config;
		}

		protected override LogDataProcessor Initialize()
		{
			var logUploadsQuery = new SqlSelect(DbSchema.LogDataUploads);
            logUploadsQuery.AddField(DbSchema.LogDataUploads.Flags);
            logUploadsQuery.AddField(DbSchema.LogDataUploads.UserName);
            logUploadsQuery.AddField(DbSchema.LogDataUploads.EndpointName);
            logUploadsQuery.AddField(DbSchema.LogDataUploads.Format);
            logUploadsQuery.AddField(DbSchema.LogDataUploads.Config);
            logUploadsQuery.Where.Add(DbSchema.LogDataUploads.Id, SqlComparisonOperator.Equals, config.Id.ToString());

            info = new LogDataInfo();
            string userName;
            string endpointName;
            using (RowReader reader = new RowReader(logUploadsQuery, System.Data.CommandBehavior.SingleRow, CurrentDb))
            {
                if (!reader.Read())
                    throw new DataImportException("The associated record was not found in LogDataUploads table.");

                info.Flags = (uint)reader.GetInt(0);
                userName = reader.GetString(1);
                endpointName = reader.GetString(2);
                // The format column goes through ChangeType so that a stored numeric type other
                // than int still yields the enum value.
                info.Format = (LogDataFileFormat)(int)Convert.ChangeType(reader.Reader.GetValue(3), typeof(int));
                info.Config = reader.GetEString(4);                    
            }

			// Passing true sends the base class's endpoint GUID along with the name.
			endpointId = EnsureEndpoint(endpointName, null, null, true).First;
			userId = EnsureUser(userName);
			// Keeps only the bits that match a known log type. With ten types the mask is 1023, so
			// stored flags of 1027 become 3, which enables only Error and Info.
			info.Flags &= (uint)((1 << LogTypes.Count) - 1);
			LogDataProcessor processor;
			if (info.Format == LogDataFileFormat.Database)
				processor = new DatabaseProcessor(config.FilePath);
			else if (info.Format  == LogDataFileFormat.MultiTab)
				processor = new MultiTabLineProcessor(config.FilePath);
			else if (info.Format  == LogDataFileFormat.Comma)
				processor = new DelimitedLineProcessor(config.FilePath, ',');
            else if (info.Format == LogDataFileFormat.Tab)
				processor = new DelimitedLineProcessor(config.FilePath, '\t');
			else if (info.Format  == LogDataFileFormat.Fixed)
            {
				if (string.IsNullOrEmpty(info.Config))
					throw new ArgumentNullException("widthsList");
				var widths = new List<int>();				
				// Config holds comma-separated column widths; for example, "10,20,5" gives widths
				// 10, 20 and 5. Any non-numeric entry aborts the import.
				foreach (var width in info.Config.Split(','))
				{
					int w;
					if (int.TryParse(width, out w))
						widths.Add(w);
					else
						throw new DataProcessingException("The width number could not be parsed.");
				}
				processor = new FixedWidthLineProcessor(config.FilePath, widths);
            }
			else
				throw new ArgumentOutOfRangeException("format");
			var excluded = new List<string>();
			// Collects each exclude message once, skipping empty ones, and hands the list to the
			// processor.
			ImportExcludesHandler.EnumerateLogDataExcludes(CurrentDb, (id, message) =>
				{
					if (!string.IsNullOrEmpty(message) && !excluded.Contains(message))
						excluded.Add(message);
				});
			processor.SetExcludes(excluded);
            logTypesMap = new NameToIdMap(DbSchema.LogTypes, CurrentDb);
			return processor;
		}
		
		protected override bool Insert(ImportData data)
		{
			if (data == null)
				throw new ArgumentException("data");

            // Fix the timestamp
			data.Timestamp = data.Timestamp.Trim(new[] { ']', '[' });

            // Unknown type names, and types whose bit is clear in the upload's flags, return
            // false, so they do not count toward the base class's commit batch.
            LogTypeInfo logTypeInfo;
            if (!LogTypes.TryGetValue(data.LogType.Name, out logTypeInfo) || logTypeInfo == null)
				return false;
			if ((info.Flags & logTypeInfo.Flag) == 0)
				return false;

            // Replaces the parsed name with its canonical casing before its ID is resolved through
            // the map; for example, "info" becomes "Info".
            data.LogType.Name = logTypeInfo.Title;
            data.LogType.UpdateId(logTypesMap);
            CurrentDb.ExecuteStoredProcedure(SpInsertLogData, new object[] { data.Timestamp, data.LogType.Id, data.Message, userId, endpointId });
			return true;
		}


	}
}
