// Stand-in for Coolite.Ext.Web (Coolite Toolkit, not served): the grid panel and its column model, selection models
// and views. The grid shows the records of its store (StoreID); its configuration is client-side only.
using System;
using System.Collections.ObjectModel;
using System.Linq;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace Coolite.Ext.Web
{
    public abstract class ColumnBase
    {
        protected ColumnBase()
        {
            this.Editor = new EditorCollection();
            this.Renderer = new Renderer();
            this.Sortable = true;
        }

        public string ColumnID { get; set; }

        public string DataIndex { get; set; }

        public string Header { get; set; }

        public string Tooltip { get; set; }

        public Unit Width { get; set; }

        public Alignment Align { get; set; }

        public bool Hidden { get; set; }

        public bool Sortable { get; set; }

        public bool Groupable { get; set; }

        public bool Editable { get; set; }

        public Renderer Renderer { get; set; }

        public EditorCollection Editor { get; private set; }
    }

    public class Column : ColumnBase
    {
    }

    public class CheckColumn : ColumnBase
    {
    }

    public enum SummaryType
    {
        None,
        Sum,
        Max
    }

    public class GroupingSummaryColumn : ColumnBase
    {
        public SummaryType SummaryType { get; set; }
    }

    public class ColumnCollection : Collection<ColumnBase>
    {
    }

    public class EditorCollection : Collection<Field>
    {
    }

    public class ColumnModel
    {
        public ColumnModel()
        {
            this.Columns = new ColumnCollection();
        }

        public ColumnCollection Columns { get; private set; }
    }

    public class RowSelectionModel : Observable
    {
        public bool SingleSelect { get; set; }
    }

    public class CheckboxSelectionModel : RowSelectionModel
    {
        public bool HideCheckAll { get; set; }
    }

    public class SelectionModelCollection : Collection<RowSelectionModel>
    {
    }

    public class GridView : Observable
    {
        public bool EnableRowBody { get; set; }

        public bool ForceFit { get; set; }

        public int ScrollOffset { get; set; }

        public JFunction GetRowClass { get; } = new JFunction();
    }

    public class GroupingView : GridView
    {
        public string GroupTextTpl { get; set; }

        public bool HideGroupedColumn { get; set; }

        public bool ShowGroupName { get; set; }

        public bool StartCollapsed { get; set; }
    }

    public class GridViewCollection : Collection<GridView>
    {
    }

    public class GroupingSummary : Plugin
    {
    }

    public class LoadMask
    {
        public bool ShowMask { get; set; }
    }

    public class SaveMask : LoadMask
    {
    }

    /// <summary>
    /// Only the panel's title and child controls render: ColumnModel, SelectionModel, View and the
    /// masks are plain objects, not child controls, and StoreID is only stored, so no grid rows or
    /// columns appear, unlike an Ext JS grid, which draws the records of its store as rows.
    /// </summary>
    public class GridPanel : PanelBase
    {
        public GridPanel()
        {
            this.ColumnModel = new ColumnModel();
            this.SelectionModel = new SelectionModelCollection();
            this.View = new GridViewCollection();
            this.LoadMask = new LoadMask();
            this.SaveMask = new SaveMask();
        }

        public string StoreID { get; set; }

        public ColumnModel ColumnModel { get; private set; }

        public SelectionModelCollection SelectionModel { get; private set; }

        public GridViewCollection View { get; private set; }

        public LoadMask LoadMask { get; private set; }

        public SaveMask SaveMask { get; private set; }

        public string AutoExpandColumn { get; set; }

        public int ClicksToEdit { get; set; }

        public bool EnableHdMenu { get; set; }

        public bool HideHeaders { get; set; }

        public bool StripeRows { get; set; }

        public bool TrackMouseOver { get; set; }

        /// <summary>Sends the changed column model to the client.</summary>
        public void Reconfigure()
        {
            this.Call("reconfigure", this.ColumnModel.Columns.Select(c => new { header = c.Header, dataIndex = c.DataIndex, hidden = c.Hidden }));
        }
    }
}
