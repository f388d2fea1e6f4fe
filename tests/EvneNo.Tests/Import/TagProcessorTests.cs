/*
 * Checks IP-range tags against the database. IPRange.Parse must reject bad ranges. Then one tag
 * and two endpoints are inserted, and TagProcessor places each endpoint by its address.
 * UpdateEndpointInIPTags evaluates one endpoint against the stored tag query. ProcessTag
 * re-evaluates one tag with a new query, and the old members drop out. The test reads
 * TagsEndpoints after each step, so each assertion sees the table as that call left it.
 */
using System;
using System.Collections.Generic;
using EvneNo.Server.Data;
using EvneNo.Server.Data.Processing;
using EvneNo.Server.Data.SqlBuilder;
using EvneNo.Server.Data.Tags;
using Xunit;

namespace EvneNo.Tests.Import
{
    public class TagProcessorTests
    {
        [Fact]
        public void IPRangeTagHoldsTheEndpointsWithAnAddressInItsRange()
        {
            // A range whose start is above its end gives null, and so does a part that is not a
            // number.
            Assert.Null(IPRange.Parse("10.0.0.9-10.0.0.1"));
            Assert.Null(IPRange.Parse("10.0.0.x"));

            using (var db = new DataHelper())
            {
                // Appending RETURNING Id makes each insert yield the new row's key as its scalar,
                // so the ids can be used in later inserts.
                Func<string, int> insert = sql => db.ExecuteIntScalar(new SqlSimpleClause(sql + " RETURNING Id"));
                Func<int, List<int>> members = tag =>
                {
                    var list = new List<int>();
                    using (var reader = new RowReader(new SqlSimpleClause("SELECT EndpointId FROM TagsEndpoints WHERE TagId = " + tag), db))
                        while (reader.Read())
                            list.Add(reader.GetInt(0));
                    return list;
                };
                // A fresh GUID name keeps this tag and its endpoints apart from rows left by other
                // runs.
                var name = Guid.NewGuid().ToString("N");
                int tagId = insert(string.Format("INSERT INTO Tags (Name, Type, Query) VALUES ('{0}', {1}, '10.1.0.0 - 10.1.255.255')", name, (int)TagType.IPRange));
                int inside = insert(string.Format("INSERT INTO Endpoints (Name) VALUES ('in-{0}')", name));
                int outside = insert(string.Format("INSERT INTO Endpoints (Name) VALUES ('out-{0}')", name));
                EndpointsDataHandler.InsertIps(db, inside, new List<byte[]> { new byte[] { 10, 1, 2, 3 } });
                EndpointsDataHandler.InsertIps(db, outside, new List<byte[]> { new byte[] { 10, 2, 0, 1 } });

                var processor = new TagProcessor(db);
                // Each endpoint is checked separately. Only the inside endpoint's address falls in
                // the stored range.
                processor.UpdateEndpointInIPTags(inside);
                processor.UpdateEndpointInIPTags(outside);
                Assert.Contains(inside, members(tagId));
                Assert.DoesNotContain(outside, members(tagId));

                // This query has no spaces around the dash, while the stored one has them, so both
                // forms must parse. After this call only the outside endpoint's address is in
                // range, so membership swaps.
                processor.ProcessTag(tagId, TagType.IPRange, "10.2.0.0-10.2.0.255");
                Assert.Contains(outside, members(tagId));
                Assert.DoesNotContain(inside, members(tagId));
            }
        }
    }
}
