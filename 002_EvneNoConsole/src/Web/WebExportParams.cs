using System.Collections.Generic;
using Coolite.Ext.Web;
using EvneNo.Console.Processing;
using EvneNo.Server.Data.Export;
using Newtonsoft.Json;

namespace EvneNo.Console.Web
{
    /// <summary>
    /// The export request that the export dialog posts as JSON (extra parameter "data").
    /// </summary>
    public class WebExportParams
    {
        public WebExportParams()
        {
            Data = new List<string>();
            ColumnsOrder = new List<int>();
            Sort = new SortInfo();
        }

        /// <summary>
        /// The ID of the exported grid.
        /// </summary>
        public string ExportId { get; set; }

        public OutputFormat Format { get; set; }
        public DataRange Range { get; set; }
        public int Offset { get; set; }
        public int PageSize { get; set; }

        /// <summary>
        /// The ID of the grid's filter in the filters cache.
        /// </summary>
        public string Filter { get; set; }

        /// <summary>
        /// The selected tree nodes, or for reports the node data and the chart and grid flags.
        /// </summary>
        public List<string> Data { get; set; }

        public List<int> ColumnsOrder { get; set; }
        public string GroupBy { get; set; }
        public SortInfo Sort { get; set; }

        public static WebExportParams FromJson(string json)
        {
            return JsonConvert.DeserializeObject<WebExportParams>(json);
        }
    }
}
