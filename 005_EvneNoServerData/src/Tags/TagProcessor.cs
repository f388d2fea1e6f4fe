using System;
using System.Collections.Generic;
using System.DirectoryServices;
using System.Linq;
using EvneNo.Config;
using EvneNo.Server.Data.Processing;
using EvneNo.Server.Data.SqlBuilder;

namespace EvneNo.Server.Data.Tags
{
	/// <summary>
	/// Keeps the endpoints of the dynamic tags: an IP range tag holds the endpoints with an address in its range,
	/// an LDAP tag the endpoints named by the computers its LDAP filter finds.
	/// </summary>
	public class TagProcessor
	{
		private const string NestedTags = "NestedTags";

		private readonly DataHelper db;

		public TagProcessor(DataHelper db)
		{
			if (db == null)
				throw new ArgumentNullException("db");

			this.db = db;
		}

		/// <summary>
		/// The tag and the tags under it, as a table of one column, TagId.
		/// </summary>
		public static string GetFuncGetNestedTags(int tagId)
		{
			return string.Format("dbo.func_Data_GetNestedTags({0}) {1}", tagId, SqlHelper.GetSafeName(NestedTags));
		}

		/// <summary>
		/// Limits the TagsEndpoints rows of a statement to the tag and the tags under it.
		/// </summary>
		public static SqlJoin GetFuncGetNestedTagsJoin(int tagId)
		{
			return new SqlJoin(GetFuncGetNestedTags(tagId), SqlHelper.GetFieldName(NestedTags, "TagId"), DbSchema.TagsEndpoints.TagId);
		}

		/// <summary>
		/// The endpoints in the tags or under them, as the table DbSchema.EndpointsInTags.
		/// </summary>
		public static string GetFuncGetEndpointsForTag(IEnumerable<int> tagIds)
		{
			return string.Format("({0}) {1}", tagIds.Join(" UNION ", id => string.Format("SELECT {0} FROM dbo.func_Data_GetEndpointsForTag({1})",
				SqlHelper.GetSafeName(DbSchema.EndpointsInTags.EndpointId), id)), SqlHelper.GetSafeName(DbSchema.EndpointsInTags.Table));
		}

		/// <summary>
		/// The ids and queries of the tags of the type.
		/// </summary>
		public IList<IntStringPair> GetTags(TagType type)
		{
			var select = new SqlSelect(DbSchema.Tags);
			select.AddField(DbSchema.Tags.Id);
			select.AddField(DbSchema.Tags.Query);
			select.Where.Add(DbSchema.Tags.Type, SqlComparisonOperator.Equals, (int)type);

			var tags = new List<IntStringPair>();
			using (var reader = new RowReader(select, db))
			{
				while (reader.Read())
					tags.Add(new IntStringPair(reader.GetInt(0), reader.GetNString(1)));
			}
			return tags;
		}

		/// <summary>
		/// Sets the endpoints of a tag that has just been created or changed.
		/// </summary>
		public void ProcessTag(int id, TagType type, string query)
		{
			switch (type)
			{
				case TagType.IPRange:
					var range = IPRange.Parse(query);
					if (range == null)
						throw new InformationException("The IP Range syntax is invalid.");
					var select = new SqlSelect(DbSchema.EndpointsIps);
					select.AddField(DbSchema.EndpointsIps.EndpointId);
					select.AddField(DbSchema.EndpointsIps.Octet1);
					select.AddField(DbSchema.EndpointsIps.Octet2);
					select.AddField(DbSchema.EndpointsIps.Octet3);
					select.AddField(DbSchema.EndpointsIps.Octet4);
					var endpoints = new HashSet<int>();
					using (var reader = new RowReader(select, db))
					{
						while (reader.Read())
							if (range.Contains(new[] { reader.GetByte(1), reader.GetByte(2), reader.GetByte(3), reader.GetByte(4) }))
								endpoints.Add(reader.GetInt(0));
					}
					SetEndpoints(id, endpoints);
					break;

				case TagType.LdapQuery:
					ProcessLdapTag(id, query);
					break;
			}
		}

		/// <summary>
		/// Puts the endpoint into the IP range tags that hold one of its addresses and takes it out of the others.
		/// </summary>
		public void UpdateEndpointInIPTags(int endpointId)
		{
			var ips = EndpointsDataHandler.SelectIps(db, endpointId).Select(ip => ip.Second).ToList();
			foreach (var tag in GetTags(TagType.IPRange))
			{
				var range = IPRange.Parse(tag.Second);
				var delete = new SqlDelete(DbSchema.TagsEndpoints);
				delete.Where.Add(DbSchema.TagsEndpoints.TagId, SqlComparisonOperator.Equals, tag.First);
				delete.Where.Add(DbSchema.TagsEndpoints.EndpointId, SqlComparisonOperator.Equals, endpointId);
				db.ExecuteNonQuery(delete);

				if (range != null && ips.Any(range.Contains))
					InsertEndpoint(tag.First, endpointId);
			}
		}

		/// <summary>
		/// Sets the endpoints of an LDAP tag: those named as the computers that its filter finds in the directory
		/// that ADConfiguration names.
		/// </summary>
		public void ProcessLdapTag(int id, string query)
		{
			var config = ADConfiguration.Current;
			var nameAttr = config.SyncConfig.ComputerNameAttr;
			var names = new List<string>();
			bool searched = false;
			try
			{
				using (var root = new DirectoryEntry(config.Path, NullIfEmpty(config.User), NullIfEmpty(config.Password), config.SyncConfig.Authentication))
				using (var searcher = new DirectorySearcher(root, query, new[] { nameAttr }))
				using (var results = searcher.FindAll())
				{
					foreach (SearchResult result in results)
					{
						var values = result.Properties[nameAttr];
						if (values != null && values.Count > 0)
							names.Add(values[0].ToString());
					}
					searched = true;
				}
			}
			catch (NullReferenceException) when (searched)
			{
				// Mono's LDAP client can fail to close a connection whose reader has already ended: the search is done.
			}

			var endpoints = new HashSet<int>();
			if (names.Count > 0)
			{
				var select = new SqlSelect(DbSchema.Endpoints);
				select.AddField(DbSchema.Endpoints.Id);
				select.Where.Add(DbSchema.Endpoints.Name, SqlComparisonOperator.In, ValueMode.Value, names);
				using (var reader = new RowReader(select, db))
				{
					while (reader.Read())
						endpoints.Add(reader.GetInt(0));
				}
			}
			SetEndpoints(id, endpoints);
		}

		private static string NullIfEmpty(string value)
		{
			return string.IsNullOrEmpty(value) ? null : value;
		}

		private void SetEndpoints(int tagId, IEnumerable<int> endpoints)
		{
			var delete = new SqlDelete(DbSchema.TagsEndpoints);
			delete.Where.Add(DbSchema.TagsEndpoints.TagId, SqlComparisonOperator.Equals, tagId);
			db.ExecuteNonQuery(delete);

			foreach (var endpointId in endpoints)
				InsertEndpoint(tagId, endpointId);
		}

		private void InsertEndpoint(int tagId, int endpointId)
		{
			var insert = new SqlInsert(DbSchema.TagsEndpoints);
			insert.AddField(DbSchema.TagsEndpoints.TagId, tagId);
			insert.AddField(DbSchema.TagsEndpoints.EndpointId, endpointId);
			db.ExecuteNonQuery(insert);
		}
	}
}
