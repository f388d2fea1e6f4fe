namespace EvneNo.Console.Dialogs
{
    public partial class ScheduleControl
    {
        protected global::Coolite.Ext.Web.Store repeatStore;
        protected global::Coolite.Ext.Web.Store durationStore;
        protected global::Coolite.Ext.Web.DateField startDateField;
        protected global::Coolite.Ext.Web.DateField endDateField;
        protected global::Coolite.Ext.Web.TimeField startTimeField;
        protected global::Coolite.Ext.Web.TimeField endTimeField;
        protected global::Coolite.Ext.Web.Checkbox syncTimeCheckBox;
        protected global::Coolite.Ext.Web.RadioGroup typeRadioGroup;
        protected global::Coolite.Ext.Web.Radio onceRadio;
        protected global::Coolite.Ext.Web.Radio dailyRadio;
        protected global::Coolite.Ext.Web.Radio weeklyRadio;
        protected global::Coolite.Ext.Web.Radio monthlyRadio;
        protected global::Coolite.Ext.Web.Panel settingsPanel;
        protected global::Coolite.Ext.Web.NumberField dayRecurNumberField;
        protected global::Coolite.Ext.Web.NumberField weekRecurNumberField;
        protected global::Coolite.Ext.Web.CheckboxGroup dayOfWeekCheckBoxGroup;
        protected global::Coolite.Ext.Web.Checkbox sunCheckbox;
        protected global::Coolite.Ext.Web.Checkbox monCheckbox;
        protected global::Coolite.Ext.Web.Checkbox tueCheckbox;
        protected global::Coolite.Ext.Web.Checkbox wedCheckbox;
        protected global::Coolite.Ext.Web.Checkbox thuCheckbox;
        protected global::Coolite.Ext.Web.Checkbox friCheckbox;
        protected global::Coolite.Ext.Web.Checkbox satCheckbox;
        protected global::Coolite.Ext.Web.TriggerField monthsTriggerField;
        protected global::Coolite.Ext.Web.TriggerField daysTriggerField;
        protected global::Coolite.Ext.Web.FieldSet repetitionFieldSet;
        protected global::Coolite.Ext.Web.NumberField repeatNumberField;
        protected global::Coolite.Ext.Web.ComboBox repeatComboBox;
        protected global::Coolite.Ext.Web.NumberField durationNumberField;
        protected global::Coolite.Ext.Web.ComboBox durationComboBox;
    }
}
