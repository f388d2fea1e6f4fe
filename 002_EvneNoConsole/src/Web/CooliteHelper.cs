using System;
using System.Collections.Generic;
using System.Linq;
using Coolite.Ext.Web;
using Newtonsoft.Json;

namespace EvneNo.Web
{
    /// <summary>
    /// Helpers for the Coolite controls and their AJAX events.
    /// </summary>
    public static class CooliteHelper
    {
        public const string FailureMessage = "The operation was not successful.";

        /// <summary>
        /// Gets the message that the page shows for an exception: an information exception's own message,
        /// else the exception goes through the exception handling policy (logged) and the generic message is shown.
        /// </summary>
        private static string GetErrorMessage(Exception ex, string message)
        {
            if (ex is InformationException)
                return ex.Message;

            try
            {
                ExceptionHelper.HandleException(ex, true);
            }
            catch (InformationException exposed)
            {
                if (message == null)
                    return exposed.Message;
            }
            catch (Exception)
            {
            }

            return message ?? ExceptionHelper.GenericErrorMessage;
        }

        public static void HandleException(Exception ex, AjaxEventArgs e)
        {
            HandleException(ex, e, null);
        }

        /// <summary>
        /// Handles the exception of an AJAX event handler: the event fails with the message to show.
        /// </summary>
        /// <param name="message">The message shown for other than information exceptions.</param>
        public static void HandleException(Exception ex, AjaxEventArgs e, string message)
        {
            e.Success = false;
            e.ErrorMessage = GetErrorMessage(ex, message);
        }

        public static void HandleException(Exception ex, NodeLoadEventArgs e)
        {
            e.Success = false;
            e.ErrorMessage = GetErrorMessage(ex, null);
        }

        /// <summary>
        /// Marks the AJAX event as failed with the general failure message.
        /// </summary>
        public static void SetAjaxFailure(AjaxEventArgs e)
        {
            e.Success = false;
            e.ErrorMessage = FailureMessage;
        }

        public static bool IsAscendingSort(SortDirection direction)
        {
            return direction != SortDirection.DESC;
        }

        public static Checkbox CreateCheckBox(string name, string label)
        {
            var checkbox = new Checkbox { BoxLabel = label };
            checkbox.CustomConfig.Add(new ConfigItem("name", name, ParameterMode.Value));
            return checkbox;
        }

        /// <summary>
        /// Hides the toolbar when none of its buttons is visible.
        /// </summary>
        public static void UpdateToolBarVisibility(Toolbar toolbar)
        {
            toolbar.Visible = toolbar.Items.Any(item => item.Visible && item is ButtonBase);
        }

        /// <summary>
        /// Selects the values in the multi-select on the page.
        /// </summary>
        public static void AddSelectClientScript<T>(MultiSelect select, IEnumerable<T> values)
        {
            select.AddScript(string.Format("{0}.setValue({1});", select.ClientID,
                JsonConvert.SerializeObject(string.Join(",", values.Select(value => value.ToString()).ToArray()))));
        }
    }
}
