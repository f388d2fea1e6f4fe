/*
 * Builds a chart from a report's data table and fills in a response object with the chart player
 * file, URL-encoded chart data and settings, and a chart id. All the work happens in the
 * constructor, which picks the pie or line builder by report style; each builder fills the chart
 * and sets HasData. Each data point gets a script link that hands drill-down JSON to the client
 * when drill-down applies.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Data;
using EvneNo.Console.Processing.Reports;
using EvneNo.Server.Data.Export;
using EvneNo.Server.Data.Processing;
using EvneNo.Web;
using Newtonsoft.Json;
using IO = System.IO;
using System.Web.UI.WebControls;
using System.Web.UI;
using am.Charts;
using System.Web;

namespace EvneNo.Console.Web
{
  /// <summary>
  /// Generates the charts.
  /// 
  /// Once generated the ajax response is available for parsing the result.
  /// </summary>
  public partial class ChartGenerator
  {
    /// <summary>
    /// Ready as soon as the constructor returns; styles other than Pie and Line leave it with empty
    /// chart values.
    /// </summary>
    public ChartDataResponse Response { get; private set; }

    #region Response Structure

    public class ChartDataResponse
    {
      public bool HasData = false;
      public bool HasDrillDown = false;
      public string Swf = string.Empty;
      public ChartDataFlashVars FlashVars = new ChartDataFlashVars();
    }

    // Amchart render variables.
    public class ChartDataFlashVars
    {
      public string chart_settings = string.Empty;
      public string chart_data = string.Empty;
      public string loading_settings = "LOADING SETTINGS";
      public string loading_data = "LOADING DATA";
      public string preloader_color = "#999999";
      public string chart_id = string.Empty;
    }

    #endregion

    private ReportInfo reportInfo;
    private int height;
    private bool disableDrillDown;

    // Response
    private DataTable data;

    public ChartGenerator(ReportInfo reportInfo, DataTable data, int height, bool disableDrillDown)
    {
      this.reportInfo = reportInfo;
      this.height = height;
      this.disableDrillDown = disableDrillDown;
      this.data = data;

      this.Response = new ChartDataResponse();
      // Drill-down counts only when the report defines a drill-down report and the caller has not
      // disabled it.
      this.Response.HasDrillDown = !disableDrillDown && reportInfo.DrillDownReport.HasValue;

      switch (reportInfo.Style)
      {
        case ChartStyle.Pie:
          {
            var chart = ConfigureChart<PieChart>(CreatePieChart());

            // Data and settings XML are URL-encoded so they can be passed to the chart player as
            // variables.
            Response.FlashVars.chart_data = HttpUtility.UrlEncode(chart.GetDataXml().OuterXml);
            Response.FlashVars.chart_settings = HttpUtility.UrlEncode(chart.GetSettingsXml().OuterXml);
            Response.FlashVars.chart_id = chart.ID;

            break;
          }
        case ChartStyle.Line:
          {
            var chart = ConfigureChart<LineChart>(CreateLineChart());

            Response.FlashVars.chart_data = HttpUtility.UrlEncode(chart.GetDataXml().OuterXml);
            Response.FlashVars.chart_settings = HttpUtility.UrlEncode(chart.GetSettingsXml().OuterXml);
            Response.FlashVars.chart_id = chart.ID;

            break;
          }
      }
    }

    private LineChart CreateLineChart()
    {
      Response.Swf = "amline.swf";

      var chart = new LineChart();
      // A fresh GUID keeps chart ids unique when several charts are on one page.
      chart.ID = ("line" + SafeGuidStr());

      chart.Colors.AddRange(MELVIZAColorPalette.GetAsArray());
      chart.Height = this.height;
      chart.Connect = true;
      chart.BalloonColor = Color.Gray;
      chart.LegendEnabled = false;
      chart.ScrollerColor = Color.Gray;
      chart.SelectionColor = Color.Gray;
      chart.SelectionAlpha = 60;
      chart.XBalloonTextColor = Color.WhiteSmoke;
      chart.BalloonColor = MELVIZAColorPalette.Colors["Gray5"];
      chart.IndicatorColor = MELVIZAColorPalette.Colors["Gray5"];

      if (data.Rows.Count > 0)
      {
        Response.HasData = true;

        // Report uses a line chart, the data table is presumed to be ordered monotonically
        var dateTimeFormat = ExportConfig.GetDateFormatForChart(this.reportInfo.Title);

        // Create data series labels
        LineChartSeriesDataItem item;
        // Column 0 must hold DateTime values, or the cast throws InvalidCastException; the rows
        // are assumed to be already in order.
        foreach (DataRow row in data.Rows)
        {
          item = new LineChartSeriesDataItem();
          // The same string id joins each x-axis label to its value point in the loop below.
          item.SeriesItemID = row[0].ToString();
          item.Value = ((DateTime)row[0]).ToString(dateTimeFormat);
          chart.Series.Add(item);
        }

        // Create line graph
        LineChartGraph graph = new LineChartGraph();
        graph.Title = this.reportInfo.Title;
        graph.LineWidth = 3;
        graph.HoverColor = MELVIZAColorPalette.Colors["Blue3"];

        LineChartValuesDataItem graphItem;
        foreach (DataRow row in data.Rows)
        {
          graphItem = new LineChartValuesDataItem();
          graphItem.SeriesItemID = row[0].ToString();
          // Column 1 supplies the plotted value, taken as its string form.
          graphItem.Value = row[1].ToString();
          graphItem.Bullet = LineChartBulletTypes.Round;
          graphItem.BulletSize = 4;
          graphItem.Url = GenerateUrl(row[0].ToString());
          graph.Items.Add(graphItem);
        }
        chart.Graphs.Add(graph);
      }
      else
      {
        Response.HasData = false;
      }

      return chart;
    }

    private PieChart CreatePieChart()
    {
      Response.Swf = "ampie.swf";

      var chart = new PieChart();
      chart.ID = ("pie" + SafeGuidStr());

      chart.Colors.AddRange(MELVIZAColorPalette.GetAsArray());
      chart.Height = this.height;
      // The radius and depth scale with height; for a height of 260 the radius is 100 and the
      // depth 10 (10.4 rounded).
      chart.PieRadius = new Unit(this.height / 2.6);
      chart.PieAngle = 15;
      chart.PieHeight =  Convert.ToInt32(this.height * 0.04);
      chart.SliceGradient = PieGradientTypes.Radiant;
      chart.SliceAlpha = 90;
      chart.SliceGradientRatio = "40,-40";
      chart.StartAnimationEffect = PieAnimationEffects.Strong;
      chart.StartAnimationRadius = new Unit(0);
      chart.PullOutEffect = PieAnimationEffects.Strong;
      chart.PullOutOnClick = true;
      chart.PullOutOnlyOne = true;
      chart.LegendEnabled = false;
      chart.DataLabelHidePercent = 4;
      chart.DataLabelMaxWidth = 300;

      if (data.Rows.Count > 0)
      {
        Response.HasData = true;
        PieChartDataItem item;
        foreach (DataRow row in data.Rows)
        {
          item = new PieChartDataItem();
          // Column 0 gives the slice title and drill-down key, column 1 its value.
          item.Title = row[0].ToString();
          item.Value = row[1].ToString();
          item.Url = GenerateUrl(row[0].ToString());
          chart.Items.Add(item);
        }

        // Slices are sorted by value, smallest first; a value that cannot be converted to a number
        // throws.
        chart.Items.Sort((p1, p2) => Convert.ToDouble(p1.Value).CompareTo(Convert.ToDouble(p2.Value)));
      }
      else
      {
        Response.HasData = false;
      }

      return chart;
    }

    /// <summary>
    /// Returns a script link even without drill-down; it then passes an empty string.
    /// </summary>
    private string GenerateUrl(string drillOn)
    {
      string drillDownFilterJson = string.Empty;
      if (reportInfo.DrillDownReport.HasValue && !disableDrillDown)
      {
        // The JSON carries the target report id and the clicked label.
        drillDownFilterJson = JsonConvert.SerializeObject(new { ReportId = this.reportInfo.DrillDownReport, DrillOn = drillOn });
      }
      // The JSON is escaped for JavaScript so it stays intact inside the single-quoted string
      // literal.
      return ScriptHelper.GetScript(null, string.Format("Melviza.ChartInfo.Current.setRenderInfo('{0}')", HttpUtility.JavaScriptStringEncode(drillDownFilterJson))).ToString(); 
    }

    private string SafeGuidStr()
    {
      // Gives 32 hex digits, with the hyphens removed from the GUID's string form.
      return Guid.NewGuid().ToString().Replace("-", "");
    }
  }
}
