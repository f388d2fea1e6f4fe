/*
 * Writes an export configuration as a landscape Letter PDF, with an optional chart page followed
 * by an optional data grid. Export stores the configuration and the new Document in fields, and
 * the chart and table methods read them from there, so one instance carries the state of one
 * export at a time. A nested page-event handler builds the header and footer tables once and draws
 * them at absolute positions at the start of every page, updating the page number each time. Chart
 * data is read through DataHelper in a snapshot transaction and embedded as a bitmap. Grid rows
 * come from the base reader exporter through a callback.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

using iTextSharp.text;
using iTextSharp.text.pdf;
using Color = iTextSharp.text.BaseColor; // the served port of iTextSharp 4 names its color BaseColor

using EvneNo.Server.Data.Export.Charts;
using EvneNo.Server.Data.Processing;
using System.Globalization;

namespace EvneNo.Server.Data.Export
{
    public class PdfExporter : ReaderExporter, IExporter
    {
        /// <summary>
        /// Draws the header and footer on every page and records the number of the last page
        /// started, which Export uses to decide on a page break.
        /// </summary>
        private class PdfEvents : IPdfPageEvent
        {
            private PdfPTable header;
            private PdfPTable footer;
            private Font footerFont;

            public PdfEvents(PdfExporter exporter)
            {
                PagesCount = 0;

                #region [Header]

                header = new PdfPTable(2);
                var pageSize = exporter.document.PageSize;
                // WriteSelectedRows needs an absolute TotalWidth; the header spans the full page
                // width, and the cell paddings supply the side margins.
                header.TotalWidth = pageSize.Width;

                var titlePhrase = new Phrase();

                string companyName = GlobalSettings.Read().CompanyName;
                var titleFont = new Font(exporter.regularFont, CompanyFontSize, Font.NORMAL, EvneNo.Server.Data.Export.PdfExporter.CompanyNameFontColor);
                titlePhrase.Add(new Chunk(companyName, titleFont));

                string documentTitle = exporter.config.Title ?? string.Empty;
                titlePhrase.Add(new Chunk("\n"));
                var subtitleFont = new Font(exporter.boldFont, TitleFontSize, Font.NORMAL, EvneNo.Server.Data.Export.PdfExporter.TitleFontColor);
                titlePhrase.Add(new Chunk(documentTitle, subtitleFont));

                header.AddCell(new PdfPCell(titlePhrase) { PaddingLeft = InToPt(LeftHFMarginIn), Border = Rectangle.NO_BORDER, HorizontalAlignment = Element.ALIGN_LEFT, VerticalAlignment = Element.ALIGN_BOTTOM });

                var logoImg = Image.GetInstance(Properties.Resources.ReportHeaderLogo);
                var logoWidth = InToPt(LogoWidthIn);
                // The logo keeps its aspect ratio at 1 inch (72 pt) wide; e.g. a 200×100 image
                // becomes 72×36 pt.
                var logoHeight = logoImg.Height * (logoWidth / logoImg.Width);
                logoImg.ScaleAbsolute(logoWidth, logoHeight);
                // Top padding pushes the logo down so its bottom lines up with the 0.7 in header
                // band; for a 36 pt logo this is 50.4 − 36 = 14.4 pt.
                header.AddCell(new PdfPCell(logoImg, false) { Border = Rectangle.NO_BORDER, PaddingTop = InToPt(HeaderHeightIn) - logoHeight, PaddingRight = InToPt(RightHFMarginIn), HorizontalAlignment = PdfPCell.ALIGN_RIGHT, VerticalAlignment = Element.ALIGN_BOTTOM });

                header.AddCell(new PdfPCell(Image.GetInstance(Properties.Resources.ReportHeaderHorizontalStrip), true) { Border = Rectangle.NO_BORDER, Colspan = 2 });

                #endregion

                #region [Footer]

                footer = new PdfPTable(4);
                footer.TotalWidth = pageSize.Width;
                footer.WidthPercentage = 100f;
                var dateWidth = InToPt(2.5f);
                var spacerWidth = InToPt(0.1f);
                var pageNoWidth = InToPt(0.75f);
                // The column widths are date 180 pt, spacer 7.2 pt and page number 54 pt, and the
                // "Page" label takes the rest; on a 792 pt landscape page that is 550.8 pt.
                footer.SetWidths(new float[]{ dateWidth, footer.TotalWidth - dateWidth - spacerWidth - pageNoWidth, spacerWidth, pageNoWidth });

                footer.AddCell(new PdfPCell(Image.GetInstance(Properties.Resources.ReportFooterHorizontalStrip), true) { Border = Rectangle.NO_BORDER, Colspan = 4 });

                footerFont = new Font(exporter.regularFont, FooterFontSize, Font.NORMAL, EvneNo.Server.Data.Export.PdfExporter.FooterFontColor);
                // The date is taken once, when the handler is created, so every page shows the
                // same export date.
                footer.AddCell(new PdfPCell(new Phrase(DateTime.Now.ToString("yyyy/MM/dd", CultureInfo.InvariantCulture), footerFont)) { Border = Rectangle.NO_BORDER, PaddingLeft = InToPt(LeftHFMarginIn), HorizontalAlignment = Element.ALIGN_LEFT, VerticalAlignment = Element.ALIGN_TOP });
                footer.AddCell(new PdfPCell(new Phrase("Page", footerFont)) { Border = Rectangle.NO_BORDER, HorizontalAlignment = Element.ALIGN_RIGHT, VerticalAlignment = Element.ALIGN_TOP });
                var pageNoStrip = Image.GetInstance(Properties.Resources.ReportFooterPageNoStrip);
                pageNoStrip.ScaleAbsoluteHeight(TitleFontSize);
                footer.AddCell(new PdfPCell(pageNoStrip, false) { Border = Rectangle.NO_BORDER, HorizontalAlignment = Element.ALIGN_CENTER, VerticalAlignment = Element.ALIGN_TOP });
                // Placeholder replaced on every page by OnStartPage; it is cell 3 of row 1 because
                // row 0 is the full-width strip.
                footer.AddCell(new PdfPCell(new Phrase("0", footerFont)) { Border = Rectangle.NO_BORDER, HorizontalAlignment = Element.ALIGN_LEFT, VerticalAlignment = Element.ALIGN_TOP });

                #endregion
            }

            public int PagesCount { get; private set; }

            #region IPdfPageEvent members

            public void OnChapter(PdfWriter writer, Document document, float paragraphPosition, Paragraph title) { }
            public void OnChapterEnd(PdfWriter writer, Document document, float paragraphPosition) { }
            public void OnCloseDocument(PdfWriter writer, Document document) { }
            public void OnEndPage(PdfWriter writer, Document document) { }
            public void OnGenericTag(PdfWriter writer, Document document, Rectangle rect, string text) { }
            public void OnOpenDocument(PdfWriter writer, Document document) { }
            public void OnParagraph(PdfWriter writer, Document document, float paragraphPosition) { }
            public void OnParagraphEnd(PdfWriter writer, Document document, float paragraphPosition) { }
            public void OnSection(PdfWriter writer, Document document, float paragraphPosition, int depth, Paragraph title) { }
            public void OnSectionEnd(PdfWriter writer, Document document, float paragraphPosition) { }

            public void OnStartPage(PdfWriter writer, Document document)
            {
                // Holds the number of the page just started, so after the chart is written it
                // tells whether the document is still on page 1.
                PagesCount = document.PageNumber;

                // The header is drawn from the top edge of the page downward; the 1.2 in top
                // margin keeps body content below it.
                header.WriteSelectedRows(0, -1, 0, document.PageSize.Height, writer.DirectContent);
                footer.Rows[1].GetCells()[3].Phrase = new Phrase(document.PageNumber.ToString(), footerFont);
                // The footer table is drawn with its top at 0.5 in (36 pt) above the bottom edge,
                // inside the 0.6 in bottom margin.
                footer.WriteSelectedRows(0, -1, 0, InToPt(0.5f), writer.DirectContent);
            }

            #endregion
        }

        #region [Constants]
        
        private const int PageDpi = 72; // Default resolution for any images inside PDF.
        /// <summary>
        /// Pixels per inch used when rendering charts, so a chart sized for the page has about 2.08
        /// times as many pixels as points.
        /// </summary>
        private const int ChartDpi = 150;
        
        // Layout constants are all in "physical inches", 1 inch = 72 points.
        private const float LeftHFMarginIn = 0.5f;
        private const float RightHFMarginIn = 0.5f;
        private const float HeaderHeightIn = 0.7f;
        private const float LogoWidthIn = 1f;
        private const float PageNoWidthIn = 0.25f;
        private const float PageTopMarginIn = 1.2f;
        private const float PageLeftMarginIn = 0.25f;
        private const float PageRightMarginIn = 0.25f;
        private const float PageBottomMarginIn = 0.6f;

        private const float CompanyFontSize = 13f;
        private const float TitleFontSize = 18f;
        private const float FooterFontSize = 12f;
        private const float TableFontSize = 8f;

        /// <summary>
        /// Embedd all fonts in pdf document.
        /// </summary>
        private const bool EmbeddFonts = true;

        #region Colors

        /// <summary>
        /// Colors are looked up by name in the shared palette once, when the type is first used.
        /// </summary>
        private static readonly Color CompanyNameFontColor = new Color(MELVIZAColorPalette.Colors["Blue11"]);
        private static readonly Color TitleFontColor = new Color(MELVIZAColorPalette.Colors["Blue11"]);
        private static readonly Color FooterFontColor = new Color(MELVIZAColorPalette.Colors["Blue12"]);
        private static readonly Color TableBorderColor = new Color(MELVIZAColorPalette.Colors["Blue8"]);
        private static readonly Color TableHeaderFontColor = new Color(MELVIZAColorPalette.Colors["Blue9"]);
        private static readonly Color TableRowFontColor = Color.Black;

        #endregion

        #endregion

        #region [Helpers]

        internal static float InToPt(float inches)
        {
            // One inch is 72 points, e.g. 0.7 in → 50.4 pt.
            return inches * PageDpi;
        }

        private static int FieldAlignmentToIText(FieldAlignment alignment)
        {
            switch (alignment)
            {
                case FieldAlignment.Left: return Element.ALIGN_LEFT;
                case FieldAlignment.Right: return Element.ALIGN_RIGHT;
				case FieldAlignment.Center: return Element.ALIGN_CENTER;
                // Any alignment not handled above falls back to left.
                default: return Element.ALIGN_LEFT;
            }
        }

        #endregion

        #region [New Charts Helpers]
        internal static System.Drawing.Font ScaleFontForChart(System.Drawing.Font font, float factor)
        {
            // Returns a new font in the same family and style at the scaled size, e.g. 10 pt × 2.5
            // → 25 pt.
            return new System.Drawing.Font(font.FontFamily, (font.SizeInPoints * factor), font.Style);
        }

        private static void ResizeChart(IChartProvider chart, float planeWidth, float planeHeight)
        {
            // convert points to chart pixels
            const float inchesScale = (float)ChartDpi / PageDpi;
            // Point sizes are converted to chart pixels at 150/72; a 756 × 482.4 pt area becomes
            // 1575 × 1005 px.
            planeWidth *= inchesScale;
            planeHeight *= inchesScale;

            // calculate scale factor
            float scale;
            var planeScale = planeWidth / planeHeight;
            var chartScale = (float)chart.Width / (float)chart.Height;
            // The side that would overflow first decides the scale, so the aspect ratio is kept. A
            // 600×400 chart in 1575×1005 px is height-bound: scale 1005/400 = 2.5125, giving
            // 1507×1005.
            if (planeScale > chartScale)
            {
                scale = planeHeight / chart.Height;
            }
            else
            {
                scale = planeWidth / chart.Width;
            }

            // rescale chart
            chart.Height = (int)(chart.Height * scale);
            // Height is set first, but width is still computed from the original width, so both
            // use the same factor; the results are truncated to whole pixels.
            chart.Width = (int)(chart.Width * scale);

            // rescale fonts
            chart.UpdateFonts(scale);
        }
        #endregion

        #region [Fields]

        private ExportConfig config;
        private Document document;
        private BaseFont regularFont;
        private BaseFont boldFont;

        #endregion

        #region [Constructors]

        /// <summary>
        /// Default contstructor
        /// </summary>
        public PdfExporter()
        {
            regularFont = BaseFont.CreateFont("Calibri.ttf", BaseFont.IDENTITY_H, PdfExporter.EmbeddFonts, false,
                Properties.Resources.Calibri, null);
            boldFont = BaseFont.CreateFont("CalibriBold.ttf", BaseFont.IDENTITY_H, PdfExporter.EmbeddFonts, false,
                Properties.Resources.CalibriBold, null);
        }

        #endregion

        #region [Methods]

        private void ExportChart()
        {
            IChartProvider selectedChart;
            switch (config.ChartStyle)
            {
                case ChartStyle.Pie:
                    selectedChart = new PieChart();
                    break;
                case ChartStyle.Line:
                    selectedChart = new LineChart();
                    break;
                default:
                    // Chart styles other than pie and line add nothing to the document.
                    return;
            }

            using (var chart = selectedChart)
            {
                // resize chart to fit PDF page
                float pageWidth = document.PageSize.Width - document.LeftMargin - document.RightMargin;
                // The usable body area is the page size minus the document margins, in points.
                float pageHeight = document.PageSize.Height - document.TopMargin - document.BottomMargin;

				ResizeChart(chart, pageWidth, pageHeight);

			    chart.Chart.PaletteCustomColors = MELVIZAColorPalette.GetAsArray();

                chart.Initialize(config);
                using (var dataHelper = new DataHelper())
                {
                    // Rows are read inside a snapshot transaction, and the first two columns of
                    // each row become one (x, y) data point.
                    dataHelper.BeginTransaction(System.Data.IsolationLevel.Snapshot);
                    var points = new List<Pair<object, object>>();
                    using (var chartReader = new RowReader(new EvneNo.Server.Data.SqlBuilder.SqlSimpleClause(config.SqlChart), dataHelper))
                        while (chartReader.Read())
                            points.Add(new Pair<object, object>(chartReader.GetValue(0), chartReader.GetValue(1)));
                    dataHelper.CommitTransaction();

                    // With no data points no image is added; the chart is still disposed by the
                    // outer using.
                    if (points.Count == 0) return;

                    // pass data to Chart for visualizing
                    chart.SetData(points);
                }

                using (var chartStream = new MemoryStream())
                {
                    chart.Chart.SaveImage(chartStream, System.Windows.Forms.DataVisualization.Charting.ChartImageFormat.Bmp);
                    // The stream is rewound so that iText reads the bitmap from its start.
                    chartStream.Seek(0, SeekOrigin.Begin);

				    var chartImage = Image.GetInstance(chartStream);
                    chartImage.Alignment = Image.ALIGN_CENTER;
                    // Scales the high-pixel bitmap back down into the body area in points, which
                    // keeps the 150 dpi detail in the PDF.
                    chartImage.ScaleToFit(pageWidth, pageHeight);

                    document.Add(chartImage);
                }
            }
        }

        private void ExportTable()
        {
            // Columns follow ColumnsOrder, with each entry used as an index into ColumnsConfig.
            var columns = config.ColumnsOrder.Select(index => config.ColumnsConfig[index]).ToList();

            var table = new PdfPTable(columns.Count);
            table.DefaultCell.Padding = 3;
            // Widths are relative and a non-positive width counts as 5; e.g. 10, 0, 20 give
            // 10:5:20, about 29%, 14% and 57% of the page width.
            table.SetWidths(columns.Select(cc => (float)(cc.Width > 0 ? cc.Width : 5)).ToArray());
            table.WidthPercentage = 100;
            table.DefaultCell.BorderColor = TableBorderColor;
            table.DefaultCell.BorderWidth = 2;
            table.DefaultCell.HorizontalAlignment = Element.ALIGN_CENTER;

            var headerFont = new Font(boldFont, TableFontSize, Font.NORMAL, TableHeaderFontColor);
            columns.ForEach(cc => table.AddCell(new Phrase(cc.Title, headerFont)));
            // The header row is repeated at the top of every page the table spans.
            table.HeaderRows = 1;

            // The cell defaults are applied when AddCell is called, so header cells get 2 pt
            // borders and data cells get 1 pt.
            table.DefaultCell.BorderWidth = 1;
            var cellFont = new Font(regularFont, TableFontSize, Font.NORMAL, TableRowFontColor);
            Export(config, (object[] values) => 
            {
                for (int i = 0; i < values.Length; i++)
                {
                    // Each value's alignment is taken from the column at the same index, so the
                    // row values must come in display order.
                    table.DefaultCell.HorizontalAlignment = FieldAlignmentToIText(columns[i].Alignment);
                    table.AddCell(new Phrase(values[i].ToString(), cellFont));
                }
            });

            document.Add(table);
        }

        #endregion

        #region [IExporter members]

        public void Export(ExportConfig config, Stream stream)
        {
            this.config = config;
            // Letter size rotated to landscape (792 × 612 pt); the margins leave room for the
            // header and footer drawn by the page events.
            document = new Document(iTextSharp.text.PageSize.Letter.Rotate(), 
                InToPt(PageLeftMarginIn), InToPt(PageRightMarginIn), 
                InToPt(PageTopMarginIn), InToPt(PageBottomMarginIn));
            var writer = PdfWriter.GetInstance(document, stream);
            var eventsHandler = new PdfEvents(this);
            // The event handler is attached before Open, so the first page also receives a header
            // and footer.
            writer.PageEvent = eventsHandler;
			document.Open();

            {
                document.AddCreator("EvneNo Console");
                document.AddCreationDate();

                if (config.HasTitle)
                {
                    document.AddTitle(config.Title);
                    document.AddSubject(config.Title);
                }
            }

            if (config.HasChartSql) 
                ExportChart();

            // The grid is exported only if ColumnsConfig has at least as many entries as
            // ColumnsOrder, so the index lookups in ExportTable have entries to map to.
            if (config.HasGridSql && (config.ColumnsConfig.Count >= config.ColumnsOrder.Count))
            {
                // When a chart was written and the document is still on page 1, the table starts
                // on a fresh page.
                if (config.HasChartSql && eventsHandler.PagesCount == 1)
                    document.NewPage();

                ExportTable();
            }

			// Closing the document finishes the last page and writes the PDF to the stream.
			document.Close();
        }

        public string Extension { get { return "pdf"; } }
        public string ContentType { get { return "application/pdf"; } }

        #endregion
    }
}
