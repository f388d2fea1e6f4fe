/*
 * Draws one data series under a title with System.Windows.Forms.DataVisualization. The constructor
 * builds a 1200 by 800 chart that holds the series and the title, and each subclass only chooses
 * the series type. Initialize must run before SetData, because it sets the title and the date
 * format that SetData uses for point labels. UpdateFonts rescales both fonts, and Dispose releases
 * the chart that Chart exposes to callers.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms.DataVisualization.Charting;

namespace EvneNo.Server.Data.Export.Charts
{
	/// <summary>
	/// A report's chart of one series: the report's title over its points (label, value).
	/// </summary>
	public abstract class ChartProvider : IChartProvider
	{
		private const int DefaultWidth = 1200;
		private const int DefaultHeight = 800;

		private readonly Title title = new Title();
		private readonly Series series = new Series();
		private string dateFormat;

		protected ChartProvider(SeriesChartType type)
		{
			Chart = new Chart { Width = DefaultWidth, Height = DefaultHeight };
			series.ChartType = type;
			Chart.Series.Add(series);
			Chart.Titles.Add(title);
		}

		public Chart Chart { get; private set; }

		public int Width
		{
			get { return Chart.Width; }
			set { Chart.Width = value; }
		}

		public int Height
		{
			get { return Chart.Height; }
			set { Chart.Height = value; }
		}

		public void Initialize(ExportConfig config)
		{
			title.Text = config.Title;
			dateFormat = config.GetDateFormatForChart();
		}

		public void SetData(List<Pair<object, object>> data)
		{
			foreach (var point in data)
			{
				// A DateTime key becomes a label in the report's chart date format. Any other key
				// goes through Convert.ToString, so a null key gives an empty label.
				var label = point.First is DateTime ? ((DateTime)point.First).ToString(dateFormat) : Convert.ToString(point.First);
				// A null or DBNull value is plotted as 0, so its point still appears; any other
				// value must convert to double.
				series.Points.AddXY(label, point.Second == null || point.Second is DBNull ? 0d : Convert.ToDouble(point.Second));
			}
		}

		public void UpdateFonts(float factor)
		{
			title.Font = PdfExporter.ScaleFontForChart(title.Font, factor);
			series.Font = PdfExporter.ScaleFontForChart(series.Font, factor);
		}

		public void Dispose()
		{
			Chart.Dispose();
		}
	}

	public class PieChart : ChartProvider
	{
		public PieChart()
			: base(SeriesChartType.Pie)
		{
		}
	}

	public class LineChart : ChartProvider
	{
		public LineChart()
			: base(SeriesChartType.Line)
		{
		}
	}
}
