/*
 * Fills the dialog's day checkbox group on the first request: one checkbox for each day from 1 to
 * 31, then one for each entry that EnumUtility returns for SpecialDays. Each checkbox gets the
 * same string for both arguments of CreateCheckBox.
 */
using System;
using EvneNo.Scheduling;
using EvneNo.Web;
using Coolite.Ext.Web;

// ReSharper disable RedundantDelegateCreation

namespace EvneNo.Console.Dialogs
{
    public class ScheduleDaysWindow : System.Web.UI.UserControl
    {
        #region Controls

        protected Window dialog;
        protected FieldSet daysFieldSet;
        protected CheckboxGroup daysCheckboxGroup;
        protected Button okButton;

        #endregion

        #region Event Handler

        protected void Page_Load(object sender, EventArgs e)
        {
            // Items are added only on the initial load, so postbacks do nothing here.
            if (!IsPostBack)
            {
                // daysFieldSet
                for (var i = 1; i <= 31; i++)
                {
                    var day = i.ToString();
                    daysCheckboxGroup.Items.Add(CooliteHelper.CreateCheckBox(day, day));
                }

                //Special Dates
                foreach (var pair in EnumUtility.GetValuesAsList<SpecialDays>())
                {
                    // Uses the Second member of each returned pair for both arguments, after the
                    // numbered days.
                    daysCheckboxGroup.Items.Add(CooliteHelper.CreateCheckBox(pair.Second, pair.Second));
                }
            }
        }

        #endregion
    }
}
