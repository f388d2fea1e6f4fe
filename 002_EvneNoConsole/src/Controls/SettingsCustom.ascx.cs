/*
 * Backs a settings panel where a user sets match colors for each action, two display checkboxes
 * and, with the global-settings permission, a company name. The first load prepares the color
 * trigger fields and hides the global panel for users without that permission. Activating the
 * panel sends stored values to the client, with colors as "#" plus hex strings in the response
 * extra params. Each change handler reads the profile settings from WebHelper, applies the posted
 * value and saves it at once, and any exception is handed to CooliteHelper.HandleException.
 */
using System;
using System.Linq;
using Coolite.Ext.Web;
using EvneNo.Server.Data.Matches;
using EvneNo.Server.Data.Processing;
using EvneNo.Server.Data.Security;
using EvneNo.Console.Processing.Filtering;
using EvneNo.Console.Web;
using EvneNo.Web;
using EvneNo.Server.Data;

namespace EvneNo.Console.Controls
{
    public partial class SettingsCustom : System.Web.UI.UserControl
    {
        protected void Page_Load(object sender, EventArgs e)
        {
            // Runs only on the first request, not on ajax postbacks.
            if (!IsPostBack)
            {
                SetupTriggerField(noneColorTriggerField);
                SetupTriggerField(quarantineColorTriggerField);
                SetupTriggerField(scrubColorTriggerField);
                SetupTriggerField(secureColorTriggerField);
                SetupTriggerField(shredColorTriggerField);
				SetupTriggerField(defaultColorTriggerField);
				SetupTriggerField(ignoreColorTriggerField);
				SetupTriggerField(recycleColorTriggerField);
                // Hiding the panel here also affects later requests, because PanelOnActivate loads
                // the company name only while the panel is visible.
                if (!WebHelper.Authorization.Check(Permission.GlobalSettings))
                    globalSettingsPanel.Visible = false;
            }
        }

        /// <summary>
        /// Gives each color field the same fixed text; the colors themselves reach the client
        /// through the extra params set in SetColorsExtraParams.
        /// </summary>
        private void SetupTriggerField(TriggerField field)
        {
            field.Text = "abcdefghijklmnopqrstuvwxyz0123456789";
        }

        /// <summary>
        /// Writes the eight match colors into the ajax response as hex strings keyed
        /// "&lt;name&gt;Color". ColorWindowOnSelect expects the colors to come back in the same "#"
        /// plus hex form.
        /// </summary>
        private static void SetColorsExtraParams(AjaxEventArgs e, Processing.ProfileSettings settings)
        {
            e.ExtraParamsResponse["noneColor"] = ToHexColor(settings.MatchColors.None);
            e.ExtraParamsResponse["quarantineColor"] = ToHexColor(settings.MatchColors.Quarantine);
            e.ExtraParamsResponse["scrubColor"] = ToHexColor(settings.MatchColors.Scrub);
            e.ExtraParamsResponse["secureColor"] = ToHexColor(settings.MatchColors.Secure);
            e.ExtraParamsResponse["shredColor"] = ToHexColor(settings.MatchColors.Shred);
			e.ExtraParamsResponse["ignoreColor"] = ToHexColor(settings.MatchColors.Ignore);
			e.ExtraParamsResponse["recycleColor"] = ToHexColor(settings.MatchColors.Recycle);
			e.ExtraParamsResponse["defaultColor"] = ToHexColor(settings.MatchColors.DefaultColor);
        }

        /// <summary>
        /// Assigns the value with the checkbox's events suspended, so loading a stored value does
        /// not raise the checkbox's own events. The finally block resumes events even if the
        /// assignment throws.
        /// </summary>
        protected static void SetCheckboxValue(Checkbox checkbox, bool value)
        {
            checkbox.SuspendEvents();
            try
            {
                checkbox.Checked = value;
            }
            finally
            {
                checkbox.ResumeEvents();
            }
        }

        protected void PanelOnActivate(object sender, AjaxEventArgs e)
        {
            try
            {
                Processing.ProfileSettings settings = WebHelper.Settings;

                SetColorsExtraParams(e, settings);
                SetCheckboxValue(matchesTimestampCheckbox, settings.UseFirstMatchesTime);
                SetCheckboxValue(dataLocalTimeCheckbox, settings.DisplayDataLocalTime);
                // Global settings are read only when Page_Load found the GlobalSettings permission
                // and left the panel visible.
                if (globalSettingsPanel.Visible)
                {
                	GlobalSettings globalSettings = WebHelper.GlobalSettings;
                	companyNameTextField.Text = globalSettings.CompanyName;
                }
            }
            catch (Exception ex)
            {
                CooliteHelper.HandleException(ex, e);
            }
        }

        /// <summary>
        /// Returns whether Save succeeded, and on failure marks the ajax response unsuccessful with
        /// a fixed message. The callers ignore the return value, so the client learns the outcome
        /// only through e.
        /// </summary>
        private bool SaveSettings(WebProfileSettings settings, AjaxEventArgs e)
        {
            if (settings.Save())
                return true;

            e.Success = false;
            e.ErrorMessage = "The settings could not be saved.";
            return false;
        }

        /// <summary>
        /// Each color is read from an extra param named after its action, parsed from hex and
        /// stored, and one save follows. A missing param makes First throw, so the catch handles it
        /// and nothing is saved.
        /// </summary>
        protected void ColorWindowOnSelect(object sender, AjaxEventArgs e)
        {
            try
            {
                Processing.ProfileSettings settings = WebHelper.Settings;

                settings.MatchColors.None = GetParamValue(e, MatchAction.None);
                settings.MatchColors.Quarantine = GetParamValue(e, MatchAction.Quarantine);
                settings.MatchColors.Scrub = GetParamValue(e, MatchAction.Scrub);
                settings.MatchColors.Secure = GetParamValue(e, MatchAction.Secure);
                settings.MatchColors.Shred = GetParamValue(e, MatchAction.Shred);
                settings.MatchColors.Ignore = GetParamValue(e, MatchAction.Ignore);
                settings.MatchColors.Recycle = GetParamValue(e, MatchAction.Recycle);
				// The default color has no MatchAction member, so its param name is the literal
				// "Default".
				settings.MatchColors.DefaultColor = GetParamValue(e, "Default");

                SaveSettings(settings, e);
            }
            catch (Exception ex)
            {
                CooliteHelper.HandleException(ex, e);
            }
        }

        protected void ResetColorsButtonOnClick(object sender, AjaxEventArgs e)
        {
            try
            {
                Processing.ProfileSettings settings = WebHelper.Settings;
                // Colors are reset and written to the response before saving, so the response
                // carries the reset colors even when the save fails and e.Success is false.
                settings.MatchColors.Reset();
                SetColorsExtraParams(e, settings);

                SaveSettings(settings, e);
            }
            catch (Exception ex)
            {
                CooliteHelper.HandleException(ex, e);
            }
        }

        private static int GetParamValue(AjaxEventArgs e, MatchAction action)
        {
            return GetParamValue(e, EnumUtility.GetNameFromValue(action));
        }

        /// <summary>
        /// First throws InvalidOperationException when no param has this name; callers rely on
        /// their catch for that case.
        /// </summary>
        private static int GetParamValue(AjaxEventArgs e, String action)
        {
            return HexToInt(e.ExtraParams.Where(t => t.Name == action).First().Value);
        }

        private static int HexToInt(string hexColor)
        {
            // Drops the first character, expected to be "#", and parses the rest as base 16:
            // "#FF8000" gives 16744448.
            return Convert.ToInt32(hexColor.Substring(1), 16);
        }

        private static string ToHexColor(int color)
        {
            // Produces "#" plus at least six uppercase hex digits, zero-padded: 255 gives
            // "#0000FF". This reverses HexToInt for values up to 0xFFFFFF.
            return String.Format("#{0}", color.ToString("X6"));
        }

        protected void OnMatchesTimestampChecked(object sender, AjaxEventArgs e)
        {
            try
            {
                Processing.ProfileSettings settings = WebHelper.Settings;
                settings.UseFirstMatchesTime = matchesTimestampCheckbox.Checked;
                SaveSettings(settings, e);
            }
            catch (Exception ex)
            {
                CooliteHelper.HandleException(ex, e);
            }
        }

        protected void OnDataLocalTimeChecked(object sender, AjaxEventArgs e)
        {
            try
            {
                Processing.ProfileSettings settings = WebHelper.Settings;
                settings.DisplayDataLocalTime = dataLocalTimeCheckbox.Checked;
                SaveSettings(settings, e);
            }
            catch (Exception ex)
            {
                CooliteHelper.HandleException(ex, e);
            }
        }

        protected void SaveGlobalSettingsButtonOnClick(object sender, AjaxEventArgs e)
        {
            try
            {
                // The permission is verified on the server before the company name is touched,
                // rather than relying on Page_Load having hidden the panel.
                WebHelper.Authorization.Verify(Permission.GlobalSettings);
                GlobalSettings globalSettings = WebHelper.GlobalSettings;
                globalSettings.CompanyName = companyNameTextField.Text;
                SaveSettings(globalSettings, e);
            }
            catch (Exception ex)
            {
                CooliteHelper.HandleException(ex, e);
            }
        }
    }
}
