/*
 * Reads log entries either from a SQLite table or from a text file, one record per call to
 * GetValues, and fills in the timestamp, log type and message. Both kinds of reader return NoData
 * at the end of input, Skip when the inherited exclusion check rejects the message, and HasData
 * otherwise. The text readers share line reading and validation, and each subclass decides only
 * how a line is split into its three columns.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Data;
using System.IO;
using EvneNo.Server.Data;
using EvneNo.Server.Data.Processing;
using EvneNo.Server.Data.SqlBuilder;
using EvneNo.Services.Processing.MatchDataImport;

namespace EvneNo.Services.Processing.LogDataImport {
	internal class DatabaseProcessor : LogDataProcessor {
		public DatabaseProcessor(string path) {
			this.db = new SQLiteDataHelper(path);
			var sql = new SqlSelect(ImportSchema.Log);
			sql.AddField(ImportSchema.Log.Timestamp);
			sql.AddField(ImportSchema.Log.LogType);
			sql.AddField(ImportSchema.Log.Message);
			this.db.OpenReader(sql);
		}

		/// <summary>
		/// Reads one row from the reader opened in the constructor. The message is checked before
		/// the other columns are copied, so an excluded row leaves data untouched.
		/// </summary>
		public override DataProcessorResult GetValues(ref ImportData data) {
			var reader = this.db.Reader;
			if (!reader.Read()) {
				return DataProcessorResult.NoData;
			}
			var msg = reader.GetString(2);
			if (this.IsExcluded(msg)) {
				return DataProcessorResult.Skip;
			}
			data.Timestamp = reader.GetString(0);
			data.LogType.Name = reader.GetString(1);
			data.Message = msg;
			return DataProcessorResult.HasData;
		}

		SQLiteDataHelper db;

		protected override void Dispose(bool disposing) {
			this.db.Dispose();
			base.Dispose(disposing);
		}
	}

	internal abstract class LineProcessor : LogDataProcessor {
		public LineProcessor(string path) {
			if (String.IsNullOrEmpty(path)) {
				throw new ArgumentNullException("path");
			}
			// The file is decoded as UTF-32.
			this.Stream = new StreamReader(path, Encoding.UTF32);
		}

		protected abstract List<string> Process(string line);

		internal const int ColumnsCount = 3;

		public StreamReader Stream { get; private set; }

		public override DataProcessorResult GetValues(ref ImportData data) {
			string line;
			// Blank lines are passed over rather than reported, so a file holding only empty lines
			// yields NoData.
			do {
				line = this.Stream.ReadLine();
				if (line == null) {
					return DataProcessorResult.NoData;
				}
			} while (line.Length == 0);
			var values = this.Process(line);
			// Each line must split into exactly three values. For example, "t|INFO|a|b" split on
			// '|' gives four values and throws.
			if (values == null || values.Count != ColumnsCount) {
				throw new ApplicationException("Line processing is invalid.");
			}
			data.Timestamp = values[0];
			data.LogType.Name = values[1];
			data.Message = values[2];
			if (!this.IsExcluded(data.Message)) {
				return DataProcessorResult.HasData;
			}
			return DataProcessorResult.Skip;
		}

		protected override void Dispose(bool disposing) {
			if (this.Stream != null) {
				this.Stream.Dispose();
				this.Stream = null;
			}
			base.Dispose(disposing);
		}
	}

	internal class DelimitedLineProcessor : LineProcessor {
		public DelimitedLineProcessor(string path, char delimiter)
			: base(path) {
			this.Delimiter = delimiter;
		}

		public char Delimiter { get; private set; }

		protected override List<string> Process(string line) {
			return new List<string>(line.Split(this.Delimiter));
		}
	}

	internal class MultiTabLineProcessor : DelimitedLineProcessor {
		public MultiTabLineProcessor(string path)
			: base(path, '\t') {
		}

		/// <summary>
		/// Collapses each run of tabs into one tab before splitting, so "a\t\t\tb\tc" becomes
		/// "a\tb\tc" and yields three values. A leading tab still produces an empty first value.
		/// </summary>
		protected override List<string> Process(string line) {
			var buff = new StringBuilder();
			var prevWasTab = false;
			for (int i = 0; i < line.Length; i++) {
				var chr = line[i];
				if (chr == '\t') {
					if (prevWasTab) {
						continue;
					}
					prevWasTab = true;
				} else if (prevWasTab) {
					prevWasTab = false;
				}
				buff.Append(chr);
			}
			return base.Process(buff.ToString());
		}
	}
}
