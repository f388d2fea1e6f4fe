/*
 * Manages uploaded data files from registration through import. Registering creates an uploads row
 * in state None inside one transaction with its type-specific detail row. UploadFile then appends
 * chunks to the file at config.FilePath, resuming at the file's current length and optionally
 * checking MD5, and marks the row Uploaded on the last chunk. As a service job, the instance
 * repeatedly picks the oldest Uploaded row and stores its Id in the shared config. It decompresses
 * the file if flagged, runs the matching importer, which marks the row Imported, and then deletes
 * or moves the file; failures set the row to Error.
 */
using System;
using System.IO;
using System.IO.Compression;
using System.Runtime.Serialization;
using System.Security.Cryptography;
using System.Threading;
using EvneNo.Server.Data;
using EvneNo.Server.Data.ServiceJobs;
using EvneNo.Server.Data.SqlBuilder;
using EvneNo.Services.Processing.LogDataImport;
using EvneNo.Services.Processing.MatchDataImport;

namespace EvneNo.Services.Processing
{
	public class UploadProcessor : IServiceJob
	{
		/// <summary>
		/// Thrown after an import when the processor is stopping; HandleProcessingTimeException
		/// passes it through unlogged and the job loop swallows it to exit.
		/// </summary>
		[Serializable]
		private class AbortException : MelvizaException
		{
			public AbortException()
			{} // empty
			public AbortException(string message)
				: base(message)
			{} // empty
			public AbortException(string message, Exception inner)
				: base(message, inner)
			{} // empty
			protected AbortException(SerializationInfo info, StreamingContext context)
				: base(info, context)
			{} // empty
		}

		/// <summary>
		/// The retry loop in RegisterNew runs with counter from 0 to MaxTrials, so up to 11
		/// uniqueness checks are made.
		/// </summary>
		private const int MaxTrials = 10;
		private const int IoBufferSize = 64 * 1024;
		/// <summary>
		/// Set by the internal constructor or by IServiceJob.Process, and handed to every importer.
		/// </summary>
		private IServiceProcessor processor;
		/// <summary>
		/// Its Id is overwritten by ProcessFile for each record, and every instance method after
		/// that acts on that record and its FilePath.
		/// </summary>
		private readonly IUploadConfig config;

		public UploadProcessor(IUploadConfig config)
		{
			this.config = config;
		}

		internal UploadProcessor(IUploadConfig config, IServiceProcessor processor)
		{
			this.config = config;
			this.processor = processor;
		}

		/// <summary>
		/// The key is stored only when non-empty; the insert runs in the same transaction as the
		/// uploads row.
		/// </summary>
		public static Guid RegisterMatchDataFile(bool compressed, byte[] key, Guid? endpointGuid)
		{
			return RegisterNew(compressed, UploadType.MatchData, endpointGuid, delegate(DataHelper db, Guid id)
			                                                              {
			                                                              	var sql = new SqlInsert(DbSchema.MatchDataUploads);
			                                                              	sql.AddField(DbSchema.MatchDataUploads.Id, id.ToString());

			                                                              	if ((key != null) && (key.Length > 0))
			                                                              		sql.AddField(DbSchema.MatchDataUploads.Key, key);
			                                                              	db.ExecuteNonQuery(sql);
			                                                              });
		}

		public static Guid RegisterLogDataFile(bool compressed, LogDataImport.LogDataInfo info, Guid? endpointGuid)
		{
			return RegisterNew(compressed, UploadType.LogData, endpointGuid, delegate(DataHelper db, Guid id)
			                                                              {
			                                                              	var sql = new SqlInsert(DbSchema.LogDataUploads);
			                                                              	sql.AddField(DbSchema.LogDataUploads.Id, id.ToString());
			                                                              	sql.AddField(DbSchema.LogDataUploads.UserName, info.User);
			                                                              	sql.AddField(DbSchema.LogDataUploads.EndpointName, info.Endpoint);
			                                                              	sql.AddField(DbSchema.LogDataUploads.Flags, (int)info.Flags);
			                                                              	sql.AddField(DbSchema.LogDataUploads.Format, (int)info.Format);

			                                                              	// A Fixed format without Config throws inside the
			                                                              	// transaction before RegisterNew reaches
			                                                              	// CommitTransaction.
			                                                              	if (!String.IsNullOrEmpty(info.Config))
			                                                              		sql.AddField(DbSchema.LogDataUploads.Config, info.Config);
			                                                              	else if (info.Format == LogDataFileFormat.Fixed)
			                                                              		throw new DataProcessingException("The fixed width format of the log file requires specyfing widths.");

			                                                              	db.ExecuteNonQuery(sql);
			                                                              });
		}

		/// <summary>
		/// Generates a GUID and queries its count, regenerating on a hit, then inserts the uploads
		/// row and runs configInsert on the same DataHelper before committing, so both rows are
		/// written under one transaction.
		/// </summary>
		static Guid RegisterNew(bool compressed, UploadType type, Guid? endpointGuid, Action<DataHelper, Guid> configInsert)
		{
			if (configInsert == null) throw new ArgumentNullException("configInsert", "configInsert is null.");
			var uploadGuid = Guid.NewGuid();

			var sqlQuery = new SqlSelect(DbSchema.Uploads);
			sqlQuery.Fields.Add(new SqlAggregateField(DbSchema.Uploads.Id, SqlAggregateFieldType.Count));
			// The condition object is kept so retries can swap in a new GUID without rebuilding
			// the query.
			var whereCondition = sqlQuery.Where.Add(DbSchema.Uploads.Id, SqlComparisonOperator.Equal, uploadGuid.ToString());

			using (var db = new DataHelper())
			{
				db.BeginTransaction();
				int counter;

				for (counter = 0; counter <= MaxTrials; ++counter)
				{
					int result = db.ExecuteIntScalar(sqlQuery);
					if (result == 0) break;
					uploadGuid = Guid.NewGuid();
					whereCondition.SetValue(uploadGuid.ToString());
				}

				// counter passes MaxTrials only if every generated GUID was already present.
				if (counter > MaxTrials)
					throw new DataProcessingException("The unique ID could not be calculated for the upload.");

				var sqlInsert = new SqlInsert(DbSchema.Uploads);
				sqlInsert.AddField(DbSchema.Uploads.Id, uploadGuid.ToString());
				sqlInsert.AddField(DbSchema.Uploads.Type, (int)type);
				sqlInsert.AddField(DbSchema.Uploads.Timestamp, SqlHelper.GetDateFullString(DateTime.Now));
				sqlInsert.AddField(DbSchema.Uploads.Compressed, compressed ? 1 : 0);
				sqlInsert.AddField(DbSchema.Uploads.State, (int)UploadState.None);

				if (endpointGuid.HasValue)
					sqlInsert.AddField(DbSchema.Uploads.EndpointGuid, endpointGuid.Value.ToString());

				db.ExecuteNonQuery(sqlInsert);

				configInsert(db, uploadGuid);

				db.CommitTransaction();
			}

			return uploadGuid;
		}

		/// <summary>
		/// Reports whether the record exists and how many bytes are already on disk, which is the
		/// offset the next chunk must use. A missing file resets an Uploaded record to Uploading,
		/// and a record in state None gets a fresh empty file.
		/// </summary>
		public static UploadInfo GetUploadInfo(IUploadConfig config)
		{
			using (var db = new DataHelper())
			{
				// check if this uploadGuid exist in db
				var sqlCheck = new SqlSelect(DbSchema.Uploads);
				sqlCheck.AddField(DbSchema.Uploads.State);
				sqlCheck.Where.Add(DbSchema.Uploads.Id, SqlComparisonOperator.Equal, config.Id.ToString());

				var state = db.ExecuteNIntScalar(sqlCheck);
				var info = new UploadInfo();

				if (state.HasValue)
				{
					info.Existing = true;
					info.State = (UploadState)state.Value;
					// info.State is assigned before this check, but the exception means no info is
					// returned for an undefined value.
					if (!((UploadState)state.Value).IsDefined())
						throw new DataImportException("The state value in the database is invalid.");

					var fileInfo = new FileInfo(config.FilePath);

					if (fileInfo.Exists) // the data file exists
					{
						// Resuming relies on the file length, not on anything stored in the
						// database.
						info.BytesWritten = (uint)fileInfo.Length;
						return info;
					}

					var dirInfo = new DirectoryInfo(config.FilePath);
					if (dirInfo.Exists) // the data file is a directory?
						throw new DataImportException("The requested file is a directory");

					if (info.State == UploadState.Uploaded) // the data file doesn't exist and the upload state is uploaded?
						UpdateState(config, UploadState.Uploading, info);

					// file doesn't exist, create a new one
					if (info.State == UploadState.None)
						File.Create(config.FilePath).Dispose();

					info.BytesWritten = 0;
				}
				else
				{
					info.Existing = false;
				}

				return info;
			}
		}

		public static bool CancelUpload(IUploadConfig config)
		{
			using (var db = new DataHelper())
			{
				var sql = new SqlDelete(DbSchema.Uploads);
				sql.Where.Add(DbSchema.Uploads.Id, SqlComparisonOperator.Equal, config.Id.ToString());

				// The file is removed or moved only when exactly one record was deleted, so an
				// unknown Id leaves the disk untouched.
				if (db.ExecuteNonQuery(sql) == 1)
				{
					RemoveUploadFile(config);
					return true;
				}
				return false;
			}
		}

		// Removes upload file.
		// Input: config - the configuration
		// Output: none
		private static void RemoveUploadFile(IUploadConfig config)
		{
			// With no importMoveDir setting the file is deleted; otherwise a relative setting is
			// resolved against the upload file's folder, the folder is created if needed and the
			// file is moved there under its own name. Any failure is only logged.
			if (File.Exists(config.FilePath))
			{
				try
				{
					string uploadBackupPath = System.Configuration.ConfigurationManager.AppSettings["importMoveDir"];
					if (string.IsNullOrEmpty(uploadBackupPath)) 
					{
						File.Delete(config.FilePath);
					} 
					else 
					{	
						if (!Path.IsPathRooted(uploadBackupPath)) 
						{
							uploadBackupPath = Path.Combine(Path.GetDirectoryName(config.FilePath), uploadBackupPath);
						}

						if (!Directory.Exists(uploadBackupPath))
						{
							Directory.CreateDirectory(uploadBackupPath);
						}

						uploadBackupPath = Path.Combine(uploadBackupPath, Path.GetFileName(config.FilePath));
						
						File.Move(config.FilePath, uploadBackupPath);
					}
				}
				catch (Exception ex)
				{
					LogHelper log = LogHelper.CreateGeneralLog();
					log.AddExceptionContext(ex);
					log.Context.Add("File path", config.FilePath);
					log.LogError("The the uploaded file could not be deleted.");
				}
			}
		}

		/// <summary>
		/// AbortException is rethrown without logging; ThreadAbortException is logged and rethrown;
		/// anything else is logged and the current record set to Error, which removes it from
		/// ProcessFile's Uploaded query.
		/// </summary>
		private void HandleProcessingTimeException(Exception ex)
		{
			if (ex is AbortException)
				throw ex;

			LogHelper log = LogHelper.CreateGeneralLog();
			log.AddExceptionContext(ex);
			log.LogError("Processing exception occurred.");

			if (ex is ThreadAbortException)
				throw ex;

			UpdateState(config, UploadState.Error);
		}

		// Updates state field in uploads table.
		// Input: config - the configuration
		//        state - the new state value
		// Output: none
		internal static void UpdateState(IUploadConfig config, UploadState state)
		{
			UpdateState(config, state, null);
		}

		/// <summary>
		/// info changes only after the database update succeeded, because UpdateRecord throws
		/// otherwise.
		/// </summary>
		internal static void UpdateState(IUploadConfig config, UploadState state, UploadInfo info)
		{
			UpdateRecord(config, sql => sql.AddField(DbSchema.Uploads.State, (int)state));
			if (info != null)
				info.State = state;
		}

		private static void UpdateRecord(IUploadConfig config, Action<SqlUpdate> addFields)
		{
			using (var db = new DataHelper())
			{
				UpdateRecord(config, addFields, db);
			}
		}

		/// <summary>
		/// Callers add the SET fields; exactly one affected row is required, so a deleted or
		/// unknown upload Id throws DataImportException.
		/// </summary>
		private static void UpdateRecord(IUploadConfig config, Action<SqlUpdate> addFields, DataHelper db)
		{
			if (config == null) throw new ArgumentNullException("config", "config is null.");
			if (addFields == null) throw new ArgumentNullException("addFields", "addFields is null.");
			if (db == null) throw new ArgumentNullException("db", "db is null.");

			var sql = new SqlUpdate(DbSchema.Uploads);
			addFields(sql);
			sql.Where.Add(DbSchema.Uploads.Id, SqlComparisonOperator.Equal, config.Id.ToString());

			if (db.ExecuteNonQuery(sql) != 1)
				throw new DataImportException(String.Format("The upload ID was not found while updating the record ({0}).", config.Id.ToString()));
		}

		// Writes the upload data files.
		// Input: config - the configuration
		//        fileOffset - the offset in bytes from the beginning of the file where the writing should start
		//        data - the actual binary data to be uploaded
		//        checksum - the expected checksum, verified if given
		//        last - inidcates that this is the last data package to be uploaded
		// Output: the upload info
		public static UploadInfo UploadFile(IUploadConfig config, byte[] data, uint fileOffset, byte[] checksum, bool last)
		{
			// Example: with 65536 bytes on disk a chunk at offset 65536 is appended, while a
			// resent chunk at offset 0, a missing record or a state other than None returns the
			// current info unchanged so the client can resume.
			var info = GetUploadInfo(config);

			if (!info.Existing || (info.BytesWritten != fileOffset) || (info.State != UploadState.None))
				return info;

			// For a non-last chunk the MD5 covers only that chunk; for the last chunk it covers
			// the existing file followed by the chunk, so it checks the whole upload. A mismatch
			// throws before anything is written.
			if ((checksum != null) && (checksum.Length > 0))
			{
				var md5 = new MD5CryptoServiceProvider();
				if (last)
				{
					using (var fs = new FileStream(config.FilePath, FileMode.Open, FileAccess.Read, FileShare.Read))
					{
						var fileData = new byte[IoBufferSize];
						while (true)
						{
							int read = fs.Read(fileData, 0, IoBufferSize);
							if (read == 0) break;
							md5.TransformBlock(fileData, 0, read, fileData, 0);
						}
					}
				}
				if ((data != null) && (data.Length > 0))
					md5.TransformFinalBlock(data, 0, data.Length);
				else
					md5.TransformFinalBlock(new byte[0], 0, 0);

				// checksum verification
				if (!md5.Hash.Compare(checksum))
					throw new DataImportException("The checksum was incorrect.");
			}

			if ((data != null) && (data.Length > 0))
			{
				// write file data
				using (var fs = new FileStream(config.FilePath, FileMode.Append, FileAccess.Write, FileShare.Read))
				{
					fs.Write(data, 0, data.Length);
					// After appending, the file length must equal the previous count plus the
					// chunk size; otherwise the actual length is recorded and an exception thrown.
					if (fs.Length == info.BytesWritten + data.Length)
					{
						info.BytesWritten += (uint)data.Length;
					}
					else
					{
						// file writing error, but we can continue
						info.BytesWritten = (uint)fs.Length;
						throw new DataImportException("Data was not completly written.");
					}
				}
			}

			// The last call marks the record Uploaded even when it carries no data, which makes
			// the file eligible for ProcessFile.
			if (last)
				UpdateState(config, UploadState.Uploaded, info);

			return info;
		}

		// Processes the oldest uploaded file.
		// Output: false if there is no uploaded file to process
		private bool ProcessFile()
		{
			// SingleRow plus timestamp ordering means only the oldest Uploaded record is handled
			// per call.
			var sqlSelect = new SqlSelect(DbSchema.Uploads);
			sqlSelect.AddField(DbSchema.Uploads.Id);
			sqlSelect.AddField(DbSchema.Uploads.Type);
			sqlSelect.AddField(DbSchema.Uploads.Compressed);
			sqlSelect.AddField(DbSchema.Uploads.EndpointGuid);
			sqlSelect.Where.Add(DbSchema.Uploads.State, SqlComparisonOperator.Equal, (int)UploadState.Uploaded);
			sqlSelect.Order.Add(new SqlOrder(DbSchema.Uploads.Timestamp));

			UploadType type;
			bool compressed;
			Guid? endpointGuid = null;

			using (var db = new DataHelper())
			using (var row = new RowReader(sqlSelect, System.Data.CommandBehavior.SingleRow, db))
			{
				// false ends the job loop; every other path returns true, so a failed record does
				// not stop later ones.
				if (!row.Read())
					return false;

				try
				{
					config.Id = new Guid(row.GetString(0));
					type = (UploadType)(int)Convert.ChangeType(row.Reader.GetValue(1), typeof(int)); // work around, couse sql in .NET 2.0 returns long
					if (!type.IsDefined())
						throw new ApplicationException("The upload type was not recognized");
					compressed = row.GetBool(2);
					endpointGuid = row.GetNGuid(3);
				}
				catch (Exception e)
				{
					HandleProcessingTimeException(e);
					return true;
				}
			}

			// A failed decompression has already been handled inside Decompress, so the loop just
			// moves on.
			if (compressed && !Decompress())
				return true;

			try
			{
				StartImporter(type, endpointGuid);
			}
			catch (Exception ex)
			{
				HandleProcessingTimeException(ex);
			}

			return true;
		}

		/// <summary>
		/// Builds the importer for the upload type, marks the record Imported from OnComplete using
		/// the DataHelper the importer passes in, and removes the upload file only when no stop was
		/// requested, so an interrupted run keeps its file.
		/// </summary>
		internal void StartImporter(UploadType type, Guid? endpointGuid)
		{
			IDataImporter importer;

			if (type == UploadType.MatchData)
			{
				importer = new MatchDataImporter(config, processor, endpointGuid);
			}
			else if (type == UploadType.LogData)
			{
				importer = new LogDataImporter(config, processor, endpointGuid);
			}
			else
			{
				throw new ArgumentOutOfRangeException("type");
			}

			importer.OnComplete += (db => UpdateRecord(config, sql => sql.AddField(DbSchema.Uploads.State, (int)UploadState.Imported), db));
			importer.Import();

			if (processor.IsStop)
				throw new AbortException();

			RemoveUploadFile(config);
		}

		// Decompresses the upload file in place
		// Output: true if success
		private bool Decompress()
		{
			string outFilePath = Path.ChangeExtension(config.FilePath, ".decompressed");

			try
			{
				using (var input = new FileStream(config.FilePath, FileMode.Open, FileAccess.Read, FileShare.Read))
				using (var dec = new DeflateStream(input, CompressionMode.Decompress))
				using (var output = new FileStream(outFilePath, FileMode.Create, FileAccess.Write, FileShare.Read))
				{
					var data = new byte[IoBufferSize];
					while (true)
					{
						int read = dec.Read(data, 0, IoBufferSize);
						if (read == 0)
							break;
						output.Write(data, 0, read);
					}
				}
			}
			catch (Exception ex)
			{
				if (File.Exists(outFilePath))
				{
					try
					{
						File.Delete(outFilePath);
					}
					catch (Exception ex1)
					{
						LogHelper log = LogHelper.CreateGeneralLog();
						log.AddExceptionContext(ex1);
						log.Context.Add("File path", outFilePath);
						log.LogError("The decompressed file could not be deleted.");
					}
				}
				HandleProcessingTimeException(ex);
				return false;
			}

			try
			{
				// The Compressed flag is cleared before the original is replaced; if this update
				// fails, the error is only logged and the record stays Uploaded.
				UpdateRecord(config, sql => sql.AddField(DbSchema.Uploads.Compressed, 0));
			}
			catch (Exception e)
			{
				LogHelper log = LogHelper.CreateGeneralLog();
				log.AddExceptionContext(e);
				log.LogError("The upload record could not be updated.");
				return false;
			}

			try
			{
				// The original is deleted first so the decompressed file can take its path.
				File.Delete(config.FilePath);
				File.Move(outFilePath, config.FilePath);
			}
			catch (Exception ex)
			{
				HandleProcessingTimeException(ex);
				return false;
			}

			return true;
		}

		/// <summary>
		/// Runs ProcessFile until a stop is requested or no Uploaded record remains.
		/// </summary>
		void IServiceJob.Process(IServiceProcessor processor)
		{
			this.processor = processor;

			try
			{
				while (!processor.IsStop)
				{
					if (!ProcessFile())
						break;
				}
			}
			catch (AbortException) { } // ignore abort exception
		}
	}
}
