// Stand-in for the amCharts ASP.NET chart controls (am.Charts, not served): the pie and line charts keep their
// settings and data items and write them as the amCharts Flash data and settings XML that the console hands to
// ampie.swf / amline.swf. Nothing is drawn on the server.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Xml;

namespace am.Charts
{
    public abstract class Chart : Control
    {
        protected Chart()
        {
            this.Colors = new List<Color>();
            this.LegendEnabled = true;
        }

        public List<Color> Colors { get; private set; }

        public int Height { get; set; }

        public bool LegendEnabled { get; set; }

        public Color BalloonColor { get; set; }

        public abstract XmlDocument GetDataXml();

        /// <summary>The settings file: &lt;settings&gt; with the values that were set.</summary>
        public XmlDocument GetSettingsXml()
        {
            XmlDocument document = new XmlDocument();
            XmlElement settings = document.CreateElement("settings");
            document.AppendChild(settings);
            Add(settings, "height", this.Height);
            Add(settings, "colors", this.Colors.Count == 0 ? null : String.Join(",", this.Colors.Select(ToHex)));
            Add(settings, "balloon/color", this.BalloonColor);
            Add(settings, "legend/enabled", this.LegendEnabled);
            this.AddSettings(settings);
            return document;
        }

        protected abstract void AddSettings(XmlElement settings);

        /// <summary>Sets settings/path (a/b/c) to the value; empty values are left out.</summary>
        protected static void Add(XmlElement parent, string path, object value)
        {
            if (value == null || value is Color && ((Color)value).IsEmpty || value is Unit && ((Unit)value).IsEmpty)
            {
                return;
            }
            foreach (string name in path.Split('/'))
            {
                parent = (XmlElement)parent.SelectSingleNode(name) ?? (XmlElement)parent.AppendChild(parent.OwnerDocument.CreateElement(name));
            }
            parent.InnerText = value is Color ? ToHex((Color)value)
                : value is bool ? ((bool)value ? "true" : "false")
                : value is Unit ? ((Unit)value).Value.ToString(CultureInfo.InvariantCulture)
                : Convert.ToString(value, CultureInfo.InvariantCulture);
        }

        protected static XmlElement Element(XmlNode parent, string name, string text)
        {
            XmlDocument document = parent as XmlDocument ?? parent.OwnerDocument;
            XmlElement element = (XmlElement)parent.AppendChild(document.CreateElement(name));
            if (text != null)
            {
                element.InnerText = text;
            }
            return element;
        }

        protected static void Attribute(XmlElement element, string name, object value)
        {
            if (value != null && !(value is string && (string)value == String.Empty))
            {
                element.SetAttribute(name, Convert.ToString(value, CultureInfo.InvariantCulture));
            }
        }

        private static string ToHex(Color color)
        {
            return "#" + color.R.ToString("X2") + color.G.ToString("X2") + color.B.ToString("X2");
        }
    }

    public enum PieGradientTypes
    {
        None,
        Radiant
    }

    public enum PieAnimationEffects
    {
        Bounce,
        Strong
    }

    public class PieChartDataItem
    {
        public string Title { get; set; }

        public string Value { get; set; }

        public string Url { get; set; }
    }

    /// <summary>Data: &lt;pie&gt;&lt;slice title="" url=""&gt;value&lt;/slice&gt;...&lt;/pie&gt;.</summary>
    public class PieChart : Chart
    {
        public PieChart()
        {
            this.Items = new List<PieChartDataItem>();
        }

        public List<PieChartDataItem> Items { get; private set; }

        public Unit PieRadius { get; set; }

        public int PieAngle { get; set; }

        public int PieHeight { get; set; }

        public PieGradientTypes SliceGradient { get; set; }

        public int SliceAlpha { get; set; }

        public string SliceGradientRatio { get; set; }

        public PieAnimationEffects StartAnimationEffect { get; set; }

        public Unit StartAnimationRadius { get; set; }

        public PieAnimationEffects PullOutEffect { get; set; }

        public bool PullOutOnClick { get; set; }

        public bool PullOutOnlyOne { get; set; }

        public int DataLabelHidePercent { get; set; }

        public int DataLabelMaxWidth { get; set; }

        public override XmlDocument GetDataXml()
        {
            XmlDocument document = new XmlDocument();
            XmlElement pie = Element(document, "pie", null);
            foreach (PieChartDataItem item in this.Items)
            {
                XmlElement slice = Element(pie, "slice", item.Value);
                Attribute(slice, "title", item.Title);
                Attribute(slice, "url", item.Url);
            }
            return document;
        }

        protected override void AddSettings(XmlElement settings)
        {
            Add(settings, "pie/radius", this.PieRadius);
            Add(settings, "pie/angle", this.PieAngle);
            Add(settings, "pie/height", this.PieHeight);
            Add(settings, "pie/alpha", this.SliceAlpha);
            Add(settings, "pie/gradient", this.SliceGradient == PieGradientTypes.None ? null : "radial");
            Add(settings, "pie/gradient_ratio", this.SliceGradientRatio);
            Add(settings, "animation/start_effect", this.StartAnimationEffect.ToString().ToLowerInvariant());
            Add(settings, "animation/start_radius", this.StartAnimationRadius);
            Add(settings, "animation/pull_out_effect", this.PullOutEffect.ToString().ToLowerInvariant());
            Add(settings, "animation/pull_out_on_click", this.PullOutOnClick);
            Add(settings, "animation/pull_out_only_one", this.PullOutOnlyOne);
            Add(settings, "data_labels/hide_labels_percent", this.DataLabelHidePercent);
            Add(settings, "data_labels/max_width", this.DataLabelMaxWidth);
        }
    }

    public enum LineChartBulletTypes
    {
        None,
        Round
    }

    public class LineChartSeriesDataItem
    {
        public string SeriesItemID { get; set; }

        public string Value { get; set; }
    }

    public class LineChartValuesDataItem
    {
        public string SeriesItemID { get; set; }

        public string Value { get; set; }

        public LineChartBulletTypes Bullet { get; set; }

        public int BulletSize { get; set; }

        public string Url { get; set; }
    }

    public class LineChartGraph
    {
        public LineChartGraph()
        {
            this.Items = new List<LineChartValuesDataItem>();
        }

        public List<LineChartValuesDataItem> Items { get; private set; }

        public string Title { get; set; }

        public int LineWidth { get; set; }

        public Color HoverColor { get; set; }
    }

    /// <summary>Data: &lt;chart&gt;&lt;series&gt;&lt;value xid=""&gt;label...&lt;/series&gt;&lt;graphs&gt;&lt;graph gid="1" title=""&gt;&lt;value xid="" bullet="" bullet_size="" url=""&gt;value...</summary>
    public class LineChart : Chart
    {
        public LineChart()
        {
            this.Series = new List<LineChartSeriesDataItem>();
            this.Graphs = new List<LineChartGraph>();
        }

        public List<LineChartSeriesDataItem> Series { get; private set; }

        public List<LineChartGraph> Graphs { get; private set; }

        public bool Connect { get; set; }

        public Color ScrollerColor { get; set; }

        public Color SelectionColor { get; set; }

        public int SelectionAlpha { get; set; }

        public Color XBalloonTextColor { get; set; }

        public Color IndicatorColor { get; set; }

        public override XmlDocument GetDataXml()
        {
            XmlDocument document = new XmlDocument();
            XmlElement chart = Element(document, "chart", null);
            XmlElement series = Element(chart, "series", null);
            foreach (LineChartSeriesDataItem item in this.Series)
            {
                Attribute(Element(series, "value", item.Value), "xid", item.SeriesItemID);
            }
            XmlElement graphs = Element(chart, "graphs", null);
            for (int i = 0; i < this.Graphs.Count; i++)
            {
                XmlElement graph = Element(graphs, "graph", null);
                Attribute(graph, "gid", i + 1);
                Attribute(graph, "title", this.Graphs[i].Title);
                foreach (LineChartValuesDataItem item in this.Graphs[i].Items)
                {
                    XmlElement value = Element(graph, "value", item.Value);
                    Attribute(value, "xid", item.SeriesItemID);
                    Attribute(value, "bullet", item.Bullet == LineChartBulletTypes.None ? null : item.Bullet.ToString().ToLowerInvariant());
                    Attribute(value, "bullet_size", item.BulletSize == 0 ? null : (object)item.BulletSize);
                    Attribute(value, "url", item.Url);
                }
            }
            return document;
        }

        protected override void AddSettings(XmlElement settings)
        {
            Add(settings, "connect", this.Connect);
            Add(settings, "scroller/color", this.ScrollerColor);
            Add(settings, "zoom/selection_color", this.SelectionColor);
            Add(settings, "zoom/selection_alpha", this.SelectionAlpha);
            Add(settings, "indicator/color", this.IndicatorColor);
            Add(settings, "indicator/x_balloon_text_color", this.XBalloonTextColor);
            XmlElement graphs = null;
            for (int i = 0; i < this.Graphs.Count; i++)
            {
                graphs = graphs ?? Element(settings, "graphs", null);
                XmlElement graph = Element(graphs, "graph", null);
                Attribute(graph, "gid", i + 1);
                Add(graph, "title", this.Graphs[i].Title);
                Add(graph, "line_width", this.Graphs[i].LineWidth);
                Add(graph, "balloon_color", this.Graphs[i].HoverColor);
            }
        }
    }
}
