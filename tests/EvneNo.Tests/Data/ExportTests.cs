/*
 * Exports one fixed query to CSV and to PDF through an ExportConfig subclass and checks what the
 * export hands to its callback. Config sets the query, the column order and widths, and a data
 * processor. Export runs config.Export and captures the file name and the stream bytes inside the
 * callback, and the test fails unless Export returns true.
 */
using System.Linq;
using System.Text;
using EvneNo.Server.Data.Export;
using EvneNo.Server.Data.Matches;
using EvneNo.Server.Data.Processing;
using Xunit;

namespace EvneNo.Tests.Data
{
    public class ExportTests
    {
        private class Config : ExportConfig
        {
            public Config(OutputFormat format)
            {
                Format = format;
                OutputName = "report";
                Title = "Matches by day";
                Sql = "SELECT 7 AS [Count], N'a \"b\", c' AS [Match], NULL AS [FileOwner]";
                // Indexes into the query's columns Count(0), Match(1), FileOwner(2), so 1, 2, 0
                // yields Match, owner, Count, the order the CSV test expects.
                ColumnsOrder.AddRange(new[] { 1, 2, 0 });
                ColumnsConfig.AddRange(new[] { new ExportColumnConfig("Match", 20), new ExportColumnConfig("Owner", 10), new ExportColumnConfig("Count", 5, FieldAlignment.Right) });
                Processors.Add(new FileOwnerDataProcessor());
            }
        }

        private static byte[] Export(ExportConfig config, out string fileName)
        {
            byte[] data = null;
            string name = null;
            // Name and bytes are taken inside the callback, where the exporter and stream are at
            // hand, and copied out through locals since out parameters cannot be captured.
            Assert.True(config.Export((exporter, stream) =>
            {
                name = config.GetFileName(exporter);
                data = stream.ToArray();
            }));
            fileName = name;
            return data;
        }

        [Fact]
        public void CsvHoldsTheRowsInColumnOrderAfterTheProcessors()
        {
            string fileName;
            var csv = Encoding.UTF8.GetString(Export(new Config(OutputFormat.CSV), out fileName));

            Assert.Equal("report.csv", fileName);
            // The expected fields go through the same Quoter, so the embedded quotes and comma
            // need no hand escaping; the NULL owner is expected as N/A after
            // FileOwnerDataProcessor, and Trim and TrimStart drop a trailing line break and a
            // UTF-8 byte order mark.
            Assert.Equal(string.Join(",", new[] { "a \"b\", c", "N/A", "7" }.Select(StringProcessors.Quoter)), csv.Trim().TrimStart('\uFEFF'));
        }

        [Fact]
        public void PdfHoldsTheChartAndTheTable()
        {
            new GlobalSettings { CompanyName = "Test Company" }.Save();
            var config = new Config(OutputFormat.PDF);
            config.ChartStyle = ChartStyle.Pie;
            config.SqlChart = "SELECT N'one' AS [Name], 1 AS [Value] UNION ALL SELECT N'two', 3";

            string fileName;
            var pdf = Export(config, out fileName);

            Assert.Equal("report.pdf", fileName);
            Assert.Equal("%PDF", Encoding.ASCII.GetString(pdf, 0, 4));
            // Two pages are expected, one for the pie chart from SqlChart and one for the table.
            Assert.Equal(2, new iTextSharp.text.pdf.PdfReader(pdf).NumberOfPages);
        }
    }
}
