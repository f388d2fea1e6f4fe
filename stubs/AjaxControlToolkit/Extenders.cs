// Stand-in for the AjaxControlToolkit (not served): its extenders only add client-side behaviour (a modal popup,
// keystroke filtering), so here they keep their settings and render nothing.
using System;
using System.Web.UI;

namespace AjaxControlToolkit
{
    public abstract class ExtenderControlBase : Control
    {
        public string TargetControlID { get; set; }

        public bool Enabled { get; set; } = true;

        protected override void Render(HtmlTextWriter writer)
        {
        }
    }

    public class ModalPopupExtender : ExtenderControlBase
    {
        public string PopupControlID { get; set; }

        public string OkControlID { get; set; }

        public string CancelControlID { get; set; }

        public string BackgroundCssClass { get; set; }

        public bool DropShadow { get; set; }

        /// <summary>Shows the popup on the client: there is no client script here, the popup panel renders as it is.</summary>
        public void Show()
        {
        }
    }

    [Flags]
    public enum FilterTypes
    {
        Custom = 1,
        Numbers = 2
    }

    public class FilteredTextBoxExtender : ExtenderControlBase
    {
        public FilterTypes FilterType { get; set; }

        public string ValidChars { get; set; }
    }
}
