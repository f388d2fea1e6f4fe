/*
 * Fills an export configuration from the client's export parameters and a grid state. It sets the
 * output name and format, then adjusts the state's paging, filter, nodes and sort order for the
 * chosen range. Finally it stores the select SQL the state generates and, when the state allows
 * export, its processors. Create returns false for an unknown range or unusable node ids.
 */
using System.Collections.Generic;
using System.Runtime.Serialization;
using EvneNo.Console.Processing;
using EvneNo.Console.Processing.EndpointsData;
using EvneNo.Server.Data.Export;
using EvneNo.Web;

namespace EvneNo.Console.Web
{
    [DataContract(Name = "ExportConfig", Namespace = "http://www.evneno.com/Services/Console")]
    class WebExportConfig : ExportConfig
    {
        public WebExportConfig()
        { }

        public bool Create(WebExportParams param, string outputName, DataGridState state)
        {
            Format = OutputFormat.Text;
            OutputName = outputName;
            Format = param.Format;
            // Without a state only the name and format are set, and Create still returns true.
            if (state != null)
            {
                Mappings = state.FieldMappings;
                state.Authorization = WebHelper.Authorization;
                // All only drops the page size. Visible uses the client's offset and page size.
                // Filtered clears both and exports every matching row. The filter is taken only
                // when the state does not ignore filters.
                switch (param.Range)
                {
                    case DataRange.All:
                        state.PageSize = 0;
                        break;
                    case DataRange.Visible:
                        state.Offset = param.Offset;
                        state.PageSize = param.PageSize;
                        if (!state.IgnoreFilter)
                            state.Filter = FiltersCache.GetFilter(param.Filter);
                        break;
                    case DataRange.Filtered:
                        state.Offset = state.PageSize = 0;
                        if (!state.IgnoreFilter)
                            state.Filter = FiltersCache.GetFilter(param.Filter);
                        break;
                    default:
                        return false;
                }

                // Node ids from the request are used only when the state has no valid nodes yet.
                if (null != param.Data && !state.Nodes.IsValid)
                {
                    state.Nodes = NodesIdsHelper.BuildNodesState(param.Data);
                    if (!state.Nodes.IsValid) return false;
                }

                ColumnsOrder.AddRange(param.ColumnsOrder);
                
                // The group field is sorted first, ascending; the sort field follows unless it is
                // the group field itself.
                if (!string.IsNullOrEmpty(param.GroupBy))
                    state.Order.Add(new EvneNo.Server.Data.SqlBuilder.SqlOrder(param.GroupBy,true));
                if (!string.IsNullOrEmpty(param.Sort.Field) && param.Sort.Field != param.GroupBy)
                    state.Order.Add(new EvneNo.Server.Data.SqlBuilder.SqlOrder(param.Sort.Field,
                                                                CooliteHelper.IsAscendingSort(param.Sort.Direction)));
                // SQL is generated last so it reflects the range, filter, nodes and order set
                // above.
                Sql = state.GenerateSelectSql(DataDestination.Export).ToString();

                if (state.CanExport)
                {
                    Processors = state.CreateProcessors();
                    Format = param.Format;
                }
            }
            return true;
        }
    }
}
