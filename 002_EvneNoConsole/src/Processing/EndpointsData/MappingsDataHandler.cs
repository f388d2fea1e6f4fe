/*
 * Reads and writes endpoint mapping rows, each tying a location and/or an endpoint name to a named
 * endpoint with a remap flag. GetRows is static and opens its own DataHelper to list every mapping
 * joined with its endpoint's name. Update, delete and insert run on the DataHelper handed to the
 * constructor, so the caller owns its connection and any transaction. Updates and inserts go
 * through stored procedures after VerifyMapping, while deletes build a SQL DELETE.
 */
using System.Collections.Generic;
using EvneNo.Server.Data;
using EvneNo.Server.Data.SqlBuilder;

namespace EvneNo.Console.Processing.EndpointsData
{
    public class MappingsDataHandler
    {
        /// <summary>
        /// Ordinals into the rows read by GetRows. They must follow the AddField order there, and
        /// Max equals the column count.
        /// </summary>
        public enum ColumnIndex
        {
            Id = 0,
            Location = 1,
            EndpointName = 2,
            Endpoint = 3,
            Remap = 4,
            Max = 5,
        }

        public class Mapping
        {
            /// <summary>
            /// Not set or read by this class.
            /// </summary>
            public int TemporaryID { get; set; }

            public int Id { get; set; }
            public string Location { get; set; }
            public string EndpointName { get; set; }
            public string Endpoint { get; set; }
            public bool Remap { get; set; }
        }

        private const string SpUpdateMapping = "Console_UpdateMapping";
        private const string SpInsertMapping = "Console_InsertMapping";

        /// <summary>
        /// Supplied by the caller and never disposed here.
        /// </summary>
        private DataHelper db;

        /// <summary>
        /// The sort field goes through SqlHelper.GetSafeName before it reaches the ORDER BY, and a
        /// null or empty field leaves the order unspecified. The Endpoint property holds the joined
        /// endpoint's name, not its id.
        /// </summary>
        public static List<Mapping> GetRows(string sortField, bool sortAscending)
        {
            SqlSelect query = new SqlSelect(DbSchema.EndpointsMappings);

            query.Joins.Add(new SqlJoin(DbSchema.Endpoints, DbSchema.EndpointsMappings.EndpointId, DbSchema.Endpoints.Id));

            if (!string.IsNullOrEmpty(sortField))
                query.Order.Add(new SqlOrder(SqlHelper.GetSafeName(sortField), sortAscending));

            query.AddField(DbSchema.EndpointsMappings.Id);
            query.AddField(DbSchema.EndpointsMappings.Location);
            query.AddField(DbSchema.EndpointsMappings.EndpointName);
            query.AddField(DbSchema.Endpoints.Name, "endpoint");
            query.AddField(DbSchema.EndpointsMappings.Remap);

            List<Mapping> list = new List<Mapping>();

            using (DataHelper db = new DataHelper())
            {
                using (RowReader r = new RowReader(query, db))
                {
                    while (r.Read())
                    {
                        list.Add(new Mapping
                                      {
                                          Id = r.GetInt((int)ColumnIndex.Id),
                                          Location = r.GetEString((int)ColumnIndex.Location),
                                          EndpointName = r.GetEString((int)ColumnIndex.EndpointName),
                                          Endpoint = r.GetString((int)ColumnIndex.Endpoint),
                                          Remap = r.GetBool((int)ColumnIndex.Remap),
                                      });
                    }
                }
            }

            return list;
        }

        public MappingsDataHandler(DataHelper db)
        {
            this.db = db;
        }

        /// <summary>
        /// The endpoint is required, and at least one of location and endpoint name must be set; a
        /// failure throws InformationException before any database call.
        /// </summary>
        private static void VerifyMapping(Mapping mapping)
        {
            if(string.IsNullOrEmpty(mapping.Endpoint))
                throw new InformationException("The mapped endpoint name cannot be empty.");

            if(string.IsNullOrEmpty(mapping.Location) && string.IsNullOrEmpty(mapping.EndpointName))
                throw new InformationException("The location and endpoint name cannot be both empty.");
        }

        /// <summary>
        /// True only when the stored procedure returns exactly 1; zero or any other count gives
        /// false.
        /// </summary>
        public bool UpdateMapping(Mapping mapping)
        {
            VerifyMapping(mapping);

            return db.ExecuteStoredProcedure(SpUpdateMapping,
                                             mapping.Id, mapping.Location, mapping.EndpointName,
                                             mapping.Endpoint, mapping.Remap) == 1;
        }
     
        /// <summary>
        /// True only when exactly one row with the id was deleted, so a missing id gives false.
        /// </summary>
        public bool DeleteMapping(int id)
        {
            SqlDelete delete = new SqlDelete(DbSchema.EndpointsMappings);
            delete.Where.Add(DbSchema.EndpointsMappings.Id, SqlComparisonOperator.Equals, id);

            return db.ExecuteNonQuery(delete) == 1;
        }

        /// <summary>
        /// Returns the stored procedure's integer result; no id is passed, only the row's values.
        /// </summary>
        public int InsertMapping(Mapping mapping)
        {
            VerifyMapping(mapping);

            return db.ExecuteStoredProcedureIntScalar(SpInsertMapping,
                                                      mapping.Location, mapping.EndpointName,
                                                      mapping.Endpoint, mapping.Remap);
        }
    }
}
