/*
 * For a FilterDataList, renders each item's controls one after another and skips the list's own
 * layout markup. Any other control gets the adapter's default rendering.
 */
using System;
using System.Web.UI;
using System.Web.UI.WebControls;
using EvneNo.Console.Processing.Filtering;

namespace EvneNo.Console.Web {
    public class FilterDataListAdapter : System.Web.UI.WebControls.Adapters.WebControlAdapter {
        protected override void RenderContents(HtmlTextWriter writer) {
            FilterDataList dl = this.Control as FilterDataList;
            if (dl != null) {
                foreach (DataListItem item in dl.Items) {
                    item.RenderControl(writer);
                }
            }
            else {
                base.RenderContents(writer);
            }
        }
    }
}
