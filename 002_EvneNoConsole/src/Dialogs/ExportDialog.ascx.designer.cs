namespace EvneNo.Console.Dialogs
{
    public partial class ExportDialog
    {
        protected global::Coolite.Ext.Web.Window dialog;

        protected global::Coolite.Ext.Web.RadioGroup formatRadioGroup;

        protected global::Coolite.Ext.Web.RadioGroup rangeRadioGroup;

        protected global::Coolite.Ext.Web.Radio allRadio;

        protected global::Coolite.Ext.Web.Radio filteredRadio;

        protected global::Coolite.Ext.Web.Radio visibleRadio;

        protected global::Coolite.Ext.Web.FieldSet emailFieldSet;

        protected global::Coolite.Ext.Web.TextField recipientsTextField;

        protected global::Coolite.Ext.Web.TextArea bodyTextArea;

        protected global::Coolite.Ext.Web.Checkbox maskCheckbox;

        protected global::Coolite.Ext.Web.TriggerField scheduleTriggerField;

        protected global::Coolite.Ext.Web.Button okButton;
    }
}
