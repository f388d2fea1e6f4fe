// Stand-in for System.Windows.Forms.DataVisualization.Charting.Chart: a pie or line chart of one series,
// with a title, drawn with System.Drawing when it is saved as an image.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;

namespace System.Windows.Forms.DataVisualization.Charting
{
    /// <summary>
    /// Only Bmp is defined here; the real ChartImageFormat also has Png, Jpeg, Gif, Tiff and EMF
    /// formats.
    /// </summary>
    public enum ChartImageFormat
    {
        Bmp
    }

    /// <summary>
    /// Only Line and Pie are defined here; the real SeriesChartType has many more, such as Column,
    /// Bar and Area.
    /// </summary>
    public enum SeriesChartType
    {
        Line,
        Pie
    }

    public class Title
    {
        public Title()
        {
            Font = new Font(FontFamily.GenericSansSerif, 14f, FontStyle.Bold);
        }

        public string Text { get; set; }
        public Font Font { get; set; }
    }

    public class DataPoint
    {
        public string AxisLabel { get; set; }
        public double[] YValues { get; set; }
    }

    public class DataPointCollection : Collection<DataPoint>
    {
        public int AddXY(object xValue, params object[] yValue)
        {
            Add(new DataPoint { AxisLabel = Convert.ToString(xValue), YValues = yValue.Select(y => Convert.ToDouble(y)).ToArray() });
            return Count - 1;
        }
    }

    public class Series
    {
        public Series()
        {
            Points = new DataPointCollection();
            Font = new Font(FontFamily.GenericSansSerif, 8f);
        }

        public SeriesChartType ChartType { get; set; }
        public DataPointCollection Points { get; private set; }
        public Font Font { get; set; }
    }

    public class Chart : IDisposable
    {
        public Chart()
        {
            Width = 300;
            Height = 300;
            Series = new Collection<Series>();
            Titles = new Collection<Title>();
            PaletteCustomColors = new Color[0];
        }

        public int Width { get; set; }
        public int Height { get; set; }
        public Color[] PaletteCustomColors { get; set; }
        public Collection<Series> Series { get; private set; }
        public Collection<Title> Titles { get; private set; }

        public void SaveImage(Stream imageStream, ChartImageFormat format)
        {
            using (var bitmap = new Bitmap(Math.Max(Width, 1), Math.Max(Height, 1)))
            {
                using (var graphics = Graphics.FromImage(bitmap))
                {
                    graphics.Clear(Color.White);
                    var area = new RectangleF(0, 0, Width, Height);
                    foreach (var title in Titles.Where(t => !string.IsNullOrEmpty(t.Text)))
                    {
                        var size = graphics.MeasureString(title.Text, title.Font, Width);
                        graphics.DrawString(title.Text, title.Font, Brushes.Black, new RectangleF((Width - size.Width) / 2, area.Top, size.Width, size.Height));
                        area = new RectangleF(area.Left, area.Top + size.Height, area.Width, area.Height - size.Height);
                    }
                    area.Inflate(-area.Width / 20, -area.Height / 20);
                    foreach (var series in Series.Where(s => s.Points.Count > 0))
                    {
                        if (series.ChartType == SeriesChartType.Pie)
                            DrawPie(graphics, series, area);
                        else
                            DrawLine(graphics, series, area);
                    }
                }
                // The format argument is not read, so the image is always written as BMP; the real
                // SaveImage writes the format asked for.
                bitmap.Save(imageStream, ImageFormat.Bmp);
            }
        }

        Color GetColor(int index)
        {
            // With no custom colours, every point gets SteelBlue; the real Chart takes its colours
            // from its Palette instead, which is BrightPastel by default.
            return PaletteCustomColors.Length == 0 ? Color.SteelBlue : PaletteCustomColors[index % PaletteCustomColors.Length];
        }

        void DrawPie(Graphics graphics, Series series, RectangleF area)
        {
            double total = series.Points.Sum(p => p.YValues[0]);
            float diameter = Math.Min(area.Width / 2, area.Height);
            var pie = new RectangleF(area.Left, area.Top + (area.Height - diameter) / 2, diameter, diameter);
            float angle = -90f;
            float lineHeight = series.Font.GetHeight(graphics) * 1.5f;
            for (int i = 0; i < series.Points.Count; i++)
            {
                var point = series.Points[i];
                float sweep = total > 0 ? (float)(360 * point.YValues[0] / total) : 0;
                using (var brush = new SolidBrush(GetColor(i)))
                {
                    if (sweep > 0)
                        graphics.FillPie(brush, pie.X, pie.Y, pie.Width, pie.Height, angle, sweep);
                    float y = area.Top + i * lineHeight;
                    graphics.FillRectangle(brush, pie.Right + 20, y, lineHeight / 2, lineHeight / 2);
                    graphics.DrawString(string.Format("{0} ({1})", point.AxisLabel, point.YValues[0]), series.Font, Brushes.Black, pie.Right + 20 + lineHeight, y);
                }
                angle += sweep;
            }
        }

        void DrawLine(Graphics graphics, Series series, RectangleF area)
        {
            double max = Math.Max(series.Points.Max(p => p.YValues[0]), 1);
            float labelHeight = series.Font.GetHeight(graphics) * 2;
            var plot = new RectangleF(area.Left + labelHeight, area.Top, area.Width - labelHeight, area.Height - labelHeight);
            graphics.DrawLine(Pens.Black, plot.Left, plot.Top, plot.Left, plot.Bottom);
            graphics.DrawLine(Pens.Black, plot.Left, plot.Bottom, plot.Right, plot.Bottom);
            graphics.DrawString(max.ToString(), series.Font, Brushes.Black, area.Left, plot.Top);

            float step = series.Points.Count > 1 ? plot.Width / (series.Points.Count - 1) : 0;
            var points = series.Points.Select((p, i) => new PointF(plot.Left + i * step, plot.Bottom - (float)(plot.Height * p.YValues[0] / max))).ToArray();
            using (var pen = new Pen(GetColor(0), 2))
            {
                if (points.Length > 1)
                    graphics.DrawLines(pen, points);
                for (int i = 0; i < points.Length; i++)
                {
                    graphics.FillEllipse(pen.Brush, points[i].X - 3, points[i].Y - 3, 6, 6);
                    graphics.DrawString(series.Points[i].AxisLabel, series.Font, Brushes.Black, points[i].X, plot.Bottom + 2);
                }
            }
        }

        /// <summary>
        /// Empty here; the real Chart is a Windows Forms control and releases its resources on
        /// Dispose.
        /// </summary>
        public void Dispose()
        {
        }
    }
}
