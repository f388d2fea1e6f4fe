/*
 * Fills a read-only dialog with the file details of one match's location just before the dialog
 * opens. DialogOnBeforeShow reads the match id from the Ajax event's extra parameters. It then
 * selects six columns from the match locations table, joined to matches, and reads a single row
 * inside a snapshot transaction. Each column is copied into its text field. Any failure, including
 * a bad id or a missing row, goes to CooliteHelper.HandleException with the event args instead of
 * propagating.
 */
#region Using directives

using System;
using EvneNo.Server.Data;
using System.Data;
using EvneNo.Server.Data.SqlBuilder;
using EvneNo.Web;
using Coolite.Ext.Web;

#endregion

namespace EvneNo.Console.Dialogs
{
    public partial class LocationPropertiesDialog : System.Web.UI.UserControl
    {
        protected void Page_Load(object sender, EventArgs e)
        {
        }

        protected void DialogOnBeforeShow(object sender, AjaxEventArgs e)
        {
            try
            {
                int matchId;
                // A missing or non-numeric matchId skips the query and ends in the "Invalid Match
                // Id" exception, which the catch below forwards.
                if (int.TryParse(e.ExtraParams["matchId"], out matchId))
                {

                    SqlSelect select = new SqlSelect(
                        DbSchema.MatchLocations);
                    select.AddField(DbSchema.MatchLocations.FileSize);
                    select.AddField(DbSchema.MatchLocations.CreateDate);
                    select.AddField(DbSchema.MatchLocations.ModifyDate);
                    select.AddField(DbSchema.MatchLocations.AccessDate);
                    select.AddField(DbSchema.MatchLocations.FileAttributes);
                    select.AddField(DbSchema.MatchLocations.FileOwner);
                    // The join pairs Matches.MatchLocationId with MatchLocations.Id, so the filter
                    // on Matches.Id picks the location of that one match.
                    select.Joins.Add(new SqlJoin(DbSchema.Matches,
                        DbSchema.Matches.MatchLocationId,
                        DbSchema.MatchLocations.Id));
                    select.Where.Add(DbSchema.Matches.Id, SqlComparisonOperator.EqualTo, matchId);

                    using (DataHelper dataHelper = new DataHelper())
                    {
                        dataHelper.BeginTransaction(IsolationLevel.Snapshot);

                        // Column indexes used below follow the AddField order: 0 size, 1 to 3
                        // create, modify and access dates, 4 attributes, 5 owner.
                        using (RowReader reader = new RowReader(select, CommandBehavior.SingleRow, dataHelper))
                        {
                            // Shared by the three date columns; a null date leaves the box empty
                            // instead of formatting a value.
                            Func<int, string> getDateString = delegate(int index)
                            {
                                DateTime? value = reader.GetNDateTime(index);
                                return value != null ? value.Value.ToLongDateString() : string.Empty;
                            };

                            if (reader.Read())
                            {
                                long? fileSize = reader.GetNLong(0);
                                fileSizeTextBox.Text = fileSize != null ? fileSize.ToString() : string.Empty;

                                createDateTextBox.Text = getDateString(1);
                                modifyDateTextBox.Text = getDateString(2);
                                accessDateTextBox.Text = getDateString(3);

                                int? fileAttributes = reader.GetNInt(4);
                                fileAttributesTextBox.Text = fileAttributes != null ? fileAttributes.ToString() : string.Empty;

                                fileOwnerTextBox.Text = reader.GetEString(5);
                            }
                            else
                            {
                                // Thrown inside both using blocks, so the commit below is skipped
                                // for a missing row.
                                throw new InformationException("The match row was not found in the database.");
                            }
                        }

                        dataHelper.CommitTransaction();
                    }
                }
                else
                {
                    throw new ApplicationException("Invalid Match Id");
                }
            }
            catch (Exception ex)
            {
                CooliteHelper.HandleException(ex, e);
            }
        }
    }
}
