namespace EvneNo.Console.Controls
{
    public partial class FilterPanel
    {
        protected global::System.Web.UI.UpdatePanel showFilterButtonUpdatePanel;
        protected global::System.Web.UI.WebControls.Panel buttonPanel;
        protected global::System.Web.UI.WebControls.PlaceHolder buttonPlaceHolder;
        protected global::System.Web.UI.WebControls.Panel defaultButtonPanel;
        protected global::System.Web.UI.WebControls.ImageButton showFilterImageButton;
        protected global::Coolite.Ext.Web.Window filterWindow;
        protected global::System.Web.UI.UpdatePanel filterUpdatePanel;
        protected global::System.Web.UI.WebControls.HiddenField stateConfig;
        protected global::System.Web.UI.WebControls.HiddenField stateFilter;
        protected global::System.Web.UI.WebControls.HiddenField selectedNodes;
        protected global::System.Web.UI.WebControls.HiddenField stateInfo;
        protected global::System.Web.UI.WebControls.HiddenField panelsInfo;
        protected global::System.Web.UI.WebControls.HiddenField currentListItemIndex;
        protected global::EvneNo.Console.Processing.Filtering.FilterDataList filterList;
        protected global::System.Web.UI.WebControls.Panel addFilterPanel;
        protected global::System.Web.UI.WebControls.DropDownList columnsList;
        protected global::System.Web.UI.WebControls.LinkButton addFilterButton;
        protected global::System.Web.UI.WebControls.LinkButton saveFilterLink;
        protected global::System.Web.UI.WebControls.Button clearButton;
        protected global::System.Web.UI.WebControls.Button acceptButton;
        protected global::System.Web.UI.WebControls.Panel listPanel;
        protected global::System.Web.UI.WebControls.Label availableItemsLabel;
        protected global::System.Web.UI.WebControls.ListBox availableItemsList;
        protected global::System.Web.UI.HtmlControls.HtmlInputButton addButton;
        protected global::System.Web.UI.HtmlControls.HtmlInputButton removeButton;
        protected global::System.Web.UI.WebControls.Label chosenItemsLabel;
        protected global::System.Web.UI.WebControls.ListBox chosenItemsList;
        protected global::System.Web.UI.WebControls.Button acceptListButton;
        protected global::System.Web.UI.WebControls.Button cancelListButton;
        protected global::AjaxControlToolkit.ModalPopupExtender listModalPopup;
        protected global::System.Web.UI.WebControls.Panel saveFilterPanel;
        protected global::System.Web.UI.WebControls.Label saveFilterTitleLabel;
        protected global::System.Web.UI.WebControls.TextBox saveFilterTitle;
        protected global::System.Web.UI.WebControls.Label saveFilterAccessLabel;
        protected global::System.Web.UI.WebControls.DropDownList saveFilterAccessList;
        protected global::System.Web.UI.WebControls.Button okSaveFilterButton;
        protected global::System.Web.UI.WebControls.Button cancelSaveFilterButton;
        protected global::AjaxControlToolkit.ModalPopupExtender saveFilterModalPopup;
        protected global::System.Web.UI.WebControls.ObjectDataSource intOperatorsSource;
        protected global::System.Web.UI.WebControls.ObjectDataSource stringOperatorsSource;
        protected global::System.Web.UI.WebControls.ObjectDataSource dateOperatorsSource;
        protected global::System.Web.UI.WebControls.ObjectDataSource listOperatorsSource;
    }
}
