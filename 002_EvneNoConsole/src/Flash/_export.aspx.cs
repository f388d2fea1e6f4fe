using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.Globalization;
using System.IO;

namespace EvneNo.Console.Flash
{
	/// <summary>
	/// The image export page of the charts (flash/charts/export.aspx): the chart posts its size ("width", "height")
	/// and its pixel rows ("r0", "r1", ...: comma-separated hex colours, "color:count" for a run),
	/// and the page answers with the image.
	/// </summary>
	public class _export : System.Web.UI.Page
	{
		protected void Page_Load(object sender, EventArgs e)
		{
			int width, height;
			if (!int.TryParse(Request.Form["width"], out width) || !int.TryParse(Request.Form["height"], out height)
				|| width <= 0 || height <= 0)
			{
				Response.StatusCode = 400;
				Response.End();
				return;
			}

			using (var bitmap = new Bitmap(width, height))
			{
				for (int y = 0; y < height; y++)
				{
					var row = Request.Form["r" + y];
					if (string.IsNullOrEmpty(row))
						continue;

					int x = 0;
					foreach (var pixel in row.Split(','))
					{
						var parts = pixel.Split(':');
						var color = Color.FromArgb(255, Color.FromArgb(int.Parse(parts[0], NumberStyles.HexNumber)));
						int count = parts.Length > 1 ? int.Parse(parts[1]) : 1;
						for (int i = 0; i < count && x < width; i++, x++)
							bitmap.SetPixel(x, y, color);
					}
				}

				using (var stream = new MemoryStream())
				{
					bitmap.Save(stream, ImageFormat.Png);
					Response.Clear();
					Response.ContentType = "image/png";
					Response.AddHeader("Content-Disposition", "attachment; filename=chart.png");
					Response.BinaryWrite(stream.ToArray());
				}
			}
			Response.End();
		}
	}
}
