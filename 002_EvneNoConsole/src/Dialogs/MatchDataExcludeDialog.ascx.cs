/*
 * Server side of a dialog that edits an import exclusion, either by match text or by location.
 * DialogOnShow clears the form, binds the match-type and location-file-type stores, and, when
 * given an id, loads that row from MatchData (current data) or from MatchDataImportExclude into
 * the controls. It also tells the client through "hasLocation" whether the row had a location.
 * OnExclude reads the form back and passes one of two argument sets to
 * ImportExcludesHandler.UpdateMatchDataExclude, returning "delete" when that call returns true.
 * Both handlers pass any exception to CooliteHelper.HandleException.
 */
using System;
using System.Linq;
using Coolite.Ext.Web;
using System.Collections.Generic;
using EvneNo.Server.Data;
using EvneNo.Server.Data.SqlBuilder;
using EvneNo.Server.Data.Processing;
using EvneNo.Web;
using System.Web.UI;
using EvneNo.Console.Web;

namespace EvneNo.Console.Dialogs
{
	public partial class MatchDataExcludeDialog : UserControl
	{
		protected void Page_Load(object sender, EventArgs e)
		{
		}

		protected void DialogOnShow(object sender, AjaxEventArgs e)
		{
			try
			{
				bool isCurrentData;
				// isCurrentData says whether id names a MatchData row or an existing exclusion
				// row; the two cases read different tables and columns below.
				int? id = UIHelper.GetExcludeDialogParams(e, out isCurrentData);

				// The controls are reset on every showing so values from the last opened row never
				// carry over when no row is loaded.
				removeCheckbox.Checked = false;

				locationRadio.Checked = false;
				matchRadio.Checked = true;

				matchTextField.Text = String.Empty;
				locationTextField.Text = String.Empty;

				ImportExcludesHandler.TypesTables tables;

				using (var db = new DataHelper())
				{
					tables = new ImportExcludesHandler.TypesTables(db);

					// Names are sorted case-insensitively for display; each Value is the numeric
					// id that getIds in OnExclude later parses back from the selected items.
					matchTypesStore.DataSource = tables.MatchTypes.Map.OrderBy(
						pair => pair.Key.ToLower()).Select(pair => new {
							Name = pair.Key,
							Value = pair.Value
						});

					locationFileTypesStore.DataSource = tables.LocationFileTypes.Map.OrderBy(
						pair => pair.Key.ToLower()).Select(pair => new {
							Name = pair.Key,
							Value = pair.Value
						});

					matchTypesStore.DataBind();
					locationFileTypesStore.DataBind();

					if (id != null)
					{
						SqlSelect select;

						if (isCurrentData)
						{
							select = new SqlSelect(DbSchema.MatchData);
							select.Fields.Add(new SqlDecryptSelectField(DbSchema.MatchData.Match));
							select.AddField(DbSchema.MatchData.Location);
							select.AddField(DbSchema.MatchData.LocationType);
							select.Where.Add(DbSchema.MatchData.Id, SqlComparisonOperator.IsEqualTo, id.Value);
						}
						else
						{
							select = new SqlSelect(DbSchema.MatchDataImportExclude);
							select.Fields.Add(new SqlDecryptSelectField(DbSchema.MatchDataImportExclude.Match));
							select.AddField(DbSchema.MatchDataImportExclude.Location);
							select.AddField(DbSchema.MatchDataImportExclude.LocationProcessed);
							select.AddField(DbSchema.MatchDataImportExclude.MatchType);
							select.AddField(DbSchema.MatchDataImportExclude.LocationType);
							select.Where.Add(DbSchema.MatchDataImportExclude.Id, SqlComparisonOperator.IsEqualTo, id.Value);
						}

						// Ordinals read below follow the order of the fields added above: 0 is
						// match, 1 is location, 2 is the location type bits or the processed flag,
						// and 3 and 4 are type lists that exist only for exclusion rows.
						using (var reader = new RowReader(select, System.Data.CommandBehavior.SingleRow, db))
						{
							if (!reader.Read())
							{
								throw new ApplicationException("The source row could not be found in the database.");
							}

							matchTextField.Text = reader.GetEString(0);

							var location = reader.GetEString(1);
							bool hasLocation = !String.IsNullOrEmpty(location);

							locationTextField.Text = location;

							if (isCurrentData)
							{
								// The processed box is ticked only when the Processed bit is set
								// and a location exists; for example, the bit set with an empty
								// location gives false.
								locProcessedCheckbox.Checked = ((reader.GetInt(2) &
									(int)EvneNo.Server.Data.Matches.LocationType.Processed) != 0) ? hasLocation : false;
							}
							else
							{
								locProcessedCheckbox.Checked = reader.GetBool(2);

								// An existing exclusion with a location opens in location mode,
								// otherwise in match mode.
								if (hasLocation)
								{
									locationRadio.Checked = true;
									matchRadio.Checked = false;
								}
								else
								{
									locationRadio.Checked = false;
									matchRadio.Checked = true;
								}

								var serializer = ImportExcludesHandler.CreateTypesSerializer();

								// Stored type lists are read back as names; addSelect turns the
								// names into ids through the lookup table and emits client script
								// that selects them, doing nothing for a null or empty list.
								var matchTypes = serializer.Read(reader.GetNString(3));
								var locationTypes = serializer.Read(reader.GetNString(4));

								Action<MultiSelect, List<string>, NameToIdMap> addSelect =
									delegate(MultiSelect ms, List<string> types, NameToIdMap table)
									{
										if (types == null || types.Count == 0)
											return;

										CooliteHelper.AddSelectClientScript(ms, 
											from pair in table.Map
											where types.Contains(pair.Key)
											select pair.Value);
									};

								addSelect(matchTypesMultiSelect, matchTypes, tables.MatchTypes);
								addSelect(locationFileTypesMultiSelect, locationTypes, tables.LocationFileTypes);
							}

							if (hasLocation)
							{
								e.ExtraParamsResponse["hasLocation"] = "1";
							}
						}
					}
					else if (!isCurrentData)
					{
						throw new ApplicationException("The source row could not be determined.");
					}
				}
			}
			catch (Exception exc)
			{
				CooliteHelper.HandleException(exc, e);
			}
		}

		protected void OnExclude(object sender, AjaxEventArgs e)
		{
			try
			{
				bool isCurrentData;
				int? id = UIHelper.GetExcludeDialogParams(e, out isCurrentData, true);

				// Each selected item's Value is parsed as an int, which relies on the store values
				// bound in DialogOnShow.
				Func<MultiSelect, List<int>> getIds = delegate(MultiSelect control)
				{
					var ids = new List<int>();

					foreach (var item in control.SelectedItems)
					{
						ids.Add(Int32.Parse(item.Value));
					}

					return ids;
				};

				bool remove = removeCheckbox.Checked;

				// Match mode sends the match text with location file types and processed set to
				// false; location mode sends the location with match types and the processed
				// checkbox. The returned flag replaces the user's remove choice.
				if (matchRadio.Checked)
				{
					remove = ImportExcludesHandler.UpdateMatchDataExclude(id, matchTextField.Text.Trim(),
						null, null, getIds(locationFileTypesMultiSelect), false,
						remove);
				}
				else
				{
					remove = ImportExcludesHandler.UpdateMatchDataExclude(id, null,
						locationTextField.Text.Trim(), getIds(matchTypesMultiSelect), null,
						locProcessedCheckbox.Checked, remove);
				}

				if (remove)
				{
					e.ExtraParamsResponse["delete"] = "1";
				}
			}
			catch (Exception exc)
			{
				CooliteHelper.HandleException(exc, e);
			}
		}
	}
}
