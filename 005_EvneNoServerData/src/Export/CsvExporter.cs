/*
 * Writes the grid query's rows as comma-separated lines, one per row, after passing each value
 * through StringProcessors.Quoter. It writes nothing when there is no grid SQL.
 */
using System.IO;

namespace EvneNo.Server.Data.Export
{
    public class CsvExporter : ReaderExporter, IExporter
	{		
		public void Export(ExportConfig config, Stream stream)
		{
			if (!config.HasGridSql)
				return;

			// Disposing the writer also closes the stream, which ExportConfig's non-closing stream
			// absorbs.
			using (var writer = new StreamWriter(stream))
			{
				Export(config, values =>
				{
					for (int i = 0; i < values.Length; ++i)
						values[i] = StringProcessors.Quoter(values[i].ToString());

					writer.WriteLine(values.Join(","));
				});
			}
		}

		public string Extension { get { return "csv"; } }
		
		public string ContentType { get { return "text/plain"; } }
	}
}
