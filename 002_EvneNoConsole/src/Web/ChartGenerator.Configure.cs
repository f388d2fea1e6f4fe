using am.Charts;
using EvneNo.Server.Data.Processing;

namespace EvneNo.Console.Web
{
  public partial class ChartGenerator
  {
    /// <summary>
    /// Applies the settings that the charts share: the palette's balloon colour where the chart sets none.
    /// </summary>
    private static T ConfigureChart<T>(T chart) where T : Chart
    {
      if (chart.BalloonColor.IsEmpty)
        chart.BalloonColor = MELVIZAColorPalette.Colors["Gray5"];

      return chart;
    }
  }
}
