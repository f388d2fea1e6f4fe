/*
 * Backs two settings grids: one for endpoint mappings, and one for location types with the
 * location names mapped to each type. The refresh handlers read rows into plain item lists and
 * bind them to the stores. The before-changed handlers check the custom-mappings permission, write
 * the client's changes in one database transaction, confirm each written record to the client by
 * its record ID, and then cancel the event. The location-names store is filled for the type ID
 * that the client sends as "id".
 */
using System;
using System.Collections.Generic;
using Coolite.Ext.Web;
using EvneNo.Console.Processing.EndpointsData;
using EvneNo.Console.Web;
using EvneNo.Web;
using EvneNo.Server.Data;
using EvneNo.Server.Data.Security;
using EvneNo.Server.Data.SqlBuilder;

namespace EvneNo.Console.Controls
{
    /// <summary>
    /// Settings page of the endpoint mappings and of the location types' mappings.
    /// </summary>
    public class SettingsMappings : System.Web.UI.UserControl
    {
        protected Store endpointsMapStore;
        protected Store locMapToStore;
        protected Store locMapStore;
        protected GridPanel endpointsGrid;
        protected GridPanel locMapToGrid;
        protected GridPanel locMapGrid;

        /// <summary>
        /// The Id column of the mapping table, built from the raw table name and used both in the
        /// select and in the update's filter.
        /// </summary>
        private static readonly string LocationFileTypeMappingsId = SqlHelper.GetFieldName(DbSchema.LocationFileTypeMappings.RawTableName, "Id");

        private sealed class LocationTypeItem
        {
            public int Id { get; set; }
            public string Name { get; set; }
        }

        /// <summary>
        /// Row shape of the location names store; the same type is used to parse the client's
        /// changes in LocMapStoreOnBeforeChanged.
        /// </summary>
        private sealed class LocationTypeMappingItem
        {
            public int Id { get; set; }
            public string Name { get; set; }
            public bool Active { get; set; }
        }

        protected void Page_Load(object sender, EventArgs e)
        {
        }

        protected void EndpointsStoreOnRefreshData(object sender, StoreRefreshDataEventArgs e)
        {
            try
            {
                // MappingsDataHandler sorts the rows by the column and in the direction the grid
                // asks for.
                endpointsMapStore.DataSource = MappingsDataHandler.GetRows(e.Sort, CooliteHelper.IsAscendingSort(e.Dir));
                endpointsMapStore.DataBind();
            }
            catch (Exception ex)
            {
                ExceptionHelper.HandleException(ex, true);
            }
        }

        protected void EndpointsStoreOnBeforeChanged(object sender, BeforeStoreChangedEventArgs e)
        {
            try
            {
                // Checked before anything is read or written; a failure goes to the catch like any
                // other error.
                WebHelper.Authorization.Verify(Permission.ManageCustomMappingsSettings);

                var changes = e.DataHandler.ObjectData<MappingsDataHandler.Mapping>();

                using (var db = new DataHelper())
                {
                    var handler = new MappingsDataHandler(db);
                    // Deletions and updates share one transaction, which is committed only after
                    // every change has succeeded.
                    db.BeginTransaction();

                    foreach (var mapping in changes.Deleted)
                    {
                        handler.DeleteMapping(mapping.Id);
                        // The confirmation list is keyed by the record ID as text, for example
                        // "12".
                        e.ConfirmationList[mapping.Id.ToString()].ConfirmRecord();
                    }

                    foreach (var mapping in changes.Updated)
                    {
                        // A record added on the page has no database ID yet.
                        var recordId = mapping.Id.ToString();
                        // recordId keeps the client's ID, taken before InsertMapping replaces
                        // mapping.Id with the new database ID, so the confirmation still finds the
                        // client's record.
                        if (mapping.Id > 0)
                            handler.UpdateMapping(mapping);
                        else
                            mapping.Id = handler.InsertMapping(mapping);

                        e.ConfirmationList[recordId].ConfirmRecord();
                    }

                    db.CommitTransaction();
                }
            }
            catch (Exception ex)
            {
                ExceptionHelper.HandleException(ex, true);
            }
            finally
            {
                // Set in finally, so the event is cancelled on success and on failure alike.
                e.Cancel = true;
            }
        }

        protected void LocMapToStoreOnRefreshData(object sender, StoreRefreshDataEventArgs e)
        {
            try
            {
                var select = new SqlSelect(DbSchema.LocationFileTypes);
                select.AddField(DbSchema.LocationFileTypes.Id);
                select.AddField(DbSchema.LocationFileTypes.Name);

                var items = new List<LocationTypeItem>();
                using (var db = new DataHelper())
                using (var reader = new RowReader(select, db))
                {
                    // Columns are read by position in the order of the AddField calls: 0 is Id and
                    // 1 is Name.
                    while (reader.Read())
                        items.Add(new LocationTypeItem { Id = reader.GetInt(0), Name = reader.GetString(1) });
                }

                locMapToStore.DataSource = items;
                locMapToStore.DataBind();
            }
            catch (Exception ex)
            {
                ExceptionHelper.HandleException(ex, true);
            }
        }

        /// <summary>
        /// Lists the location names mapped to the location type selected in the "Mapped Location" grid (parameter "id").
        /// </summary>
        protected void LocMapStoreOnRefreshData(object sender, StoreRefreshDataEventArgs e)
        {
            try
            {
                var items = new List<LocationTypeMappingItem>();
                int typeId;
                // A missing or non-numeric "id" skips the query, so an empty list is bound and the
                // grid is cleared.
                if (int.TryParse(e.Parameters["id"], out typeId))
                {
                    var select = new SqlSelect(DbSchema.LocationFileTypeMappings);
                    select.AddField(LocationFileTypeMappingsId);
                    select.AddField(DbSchema.LocationFileTypeMappings.Name);
                    select.AddField(DbSchema.LocationFileTypeMappings.Active);
                    // Only names mapped to the selected location type are listed; for example,
                    // "id" = "3" lists the rows whose type ID is 3.
                    select.Where.Add(DbSchema.LocationFileTypeMappings.LocationFileTypeId, SqlComparisonOperator.Equals, typeId);

                    using (var db = new DataHelper())
                    using (var reader = new RowReader(select, db))
                    {
                        while (reader.Read())
                            items.Add(new LocationTypeMappingItem { Id = reader.GetInt(0), Name = reader.GetString(1), Active = reader.GetBool(2) });
                    }
                }

                locMapStore.DataSource = items;
                locMapStore.DataBind();
            }
            catch (Exception ex)
            {
                ExceptionHelper.HandleException(ex, true);
            }
        }

        protected void LocMapStoreOnBeforeChanged(object sender, BeforeStoreChangedEventArgs e)
        {
            try
            {
                WebHelper.Authorization.Verify(Permission.ManageCustomMappingsSettings);

                var changes = e.DataHandler.ObjectData<LocationTypeMappingItem>();

                using (var db = new DataHelper())
                {
                    db.BeginTransaction();

                    // Only updated records are written, and only their Active flag; names are not
                    // changed here.
                    foreach (var item in changes.Updated)
                    {
                        var update = new SqlUpdate(DbSchema.LocationFileTypeMappings);
                        // Active is stored as 1 or 0.
                        update.AddField(DbSchema.LocationFileTypeMappings.Active, item.Active ? 1 : 0);
                        update.Where.Add(LocationFileTypeMappingsId, SqlComparisonOperator.Equals, item.Id);
                        db.ExecuteNonQuery(update);
                        e.ConfirmationList[item.Id.ToString()].ConfirmRecord();
                    }

                    db.CommitTransaction();
                }
            }
            catch (Exception ex)
            {
                ExceptionHelper.HandleException(ex, true);
            }
            finally
            {
                // Cancelled in finally, as in the endpoints handler.
                e.Cancel = true;
            }
        }
    }
}
