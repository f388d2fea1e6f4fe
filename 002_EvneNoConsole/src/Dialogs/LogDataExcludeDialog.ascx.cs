/*
 * Handles the server side of a dialog that edits the message of a log-data exclusion. When the
 * dialog opens, it clears its fields and then loads the message, either from a log row or from an
 * existing exclude row. On confirm, it passes the trimmed message and the remove flag to
 * ImportExcludesHandler. When removal was chosen, it also returns a "delete" flag to the client.
 * Both handlers pass any exception to CooliteHelper.HandleException.
 */
using System;
using System.Data;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using EvneNo.Console.Web;
using EvneNo.Server.Data;
using EvneNo.Server.Data.Processing;
using EvneNo.Server.Data.SqlBuilder;
using Coolite.Ext.Web;
using EvneNo.Web;

namespace EvneNo.Console.Dialogs
{
	public class LogDataExcludeDialog : UserControl
	{
		protected Coolite.Ext.Web.Window dialog;
		protected Coolite.Ext.Web.TextField messageTextField;
		protected Coolite.Ext.Web.Checkbox removeCheckbox;
		protected Coolite.Ext.Web.Button okButton;

		protected void Page_Load(object sender, EventArgs e)
		{
		}

		protected void DialogOnShow(object sender, AjaxEventArgs e)
		{
			try
			{
				bool logData;
				// The id and the logData flag come from the Ajax event's parameters. This call
				// passes false as the last argument, where OnExclude passes true.
				int? id = UIHelper.GetExcludeDialogParams(e, out logData, false);

				// The fields are reset before the id check, so a dialog opened without an id shows
				// empty values instead of the previous ones.
				removeCheckbox.Checked = false;
				messageTextField.Text = string.Empty;

				if (!id.HasValue)
					return;
				else
				{
					using (var helper = new DataHelper())
					{
						SqlSelect select;
						// If logData is set, the message is read from the LogData row with this
						// id. Otherwise it is read from the LogDataImportExclude row.
						if (logData)
						{
							select = new SqlSelect(DbSchema.LogData);
							select.AddField(DbSchema.LogData.Message);
							select.Where.Add(DbSchema.LogData.Id, SqlComparisonOperator.Equals, id.Value);
						}
						else
						{
							select = new SqlSelect(DbSchema.LogDataImportExclude);
							select.AddField(DbSchema.LogDataImportExclude.Message);
							select.Where.Add(DbSchema.LogDataImportExclude.Id, SqlComparisonOperator.Equals, id.Value);
						}
						using (var reader = new RowReader(select, CommandBehavior.SingleRow, helper))
						{
							// A missing row throws. The catch below then reports the error through
							// the Ajax response, and the text field stays empty.
							if (!reader.Read())
								throw new ApplicationException("The source row could not be found in the database.");

							messageTextField.Text = reader.GetEString(0);
						}
					}
				}
			}
			catch (Exception ex)
			{
				CooliteHelper.HandleException(ex, e);
			}
		}

		protected void OnExclude(object sender, AjaxEventArgs e)
		{
			try
			{
				bool logData;
				int? id = UIHelper.GetExcludeDialogParams(e, out logData, true);
				// The id is passed as it comes, null included, together with the trimmed text and
				// the checkbox state.
				ImportExcludesHandler.UpdateLogDataExclude(id, messageTextField.Text.Trim(), removeCheckbox.Checked);

				// The extra "delete" = "1" in the response tells the client side that removal was
				// requested.
				if (removeCheckbox.Checked)
					e.ExtraParamsResponse["delete"] = "1";
			}
			catch (Exception ex)
			{
				CooliteHelper.HandleException(ex, e);
			}
		}
	}
}
