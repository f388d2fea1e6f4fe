using System;
using System.Runtime.Serialization;
using EvneNo.Config;

namespace EvneNo.Server.Data.Processing
{
	/// <summary>
	/// Settings kept in the database (table WebProfiles) as XML, one row per id: a user's id or the global one.
	/// </summary>
	[DataContract(Namespace = "http://www.evneno.com")]
	public abstract class WebProfileSettings : ProfileSettingsBase
	{
		protected abstract string GetId();

		public abstract bool Save();

		/// <summary>
		/// Sets the values that the stored settings leave empty.
		/// </summary>
		protected virtual void Init()
		{
		}

		protected static T Read<T>(string id) where T : WebProfileSettings, new()
		{
			string xml;
			using (var db = new DataHelper())
			using (var command = db.CreateCommand("SELECT [Settings] FROM [WebProfiles] WHERE [Id] = @p0", id))
			{
				xml = db.Db.ExecuteScalar(command) as string;
			}

			T settings = string.IsNullOrEmpty(xml) ? null : new XmlDataContractSerializer<T>().Read(xml);
			if (settings == null)
				settings = new T();

			settings.Init();
			settings.Modified = false;
			return settings;
		}

		protected bool Save<T>() where T : WebProfileSettings
		{
			var id = GetId();
			if (id == null)
				return false;

			if (!Modified)
				return true;

			var xml = new XmlDataContractSerializer<T>().Write((T)this);
			using (var db = new DataHelper())
			{
				db.BeginTransaction();
				using (var update = db.CreateCommand("UPDATE [WebProfiles] SET [Settings] = @p1 WHERE [Id] = @p0", id, xml))
				{
					if (db.Db.ExecuteNonQuery(update, db.Transaction) == 0)
						using (var insert = db.CreateCommand("INSERT INTO [WebProfiles] ([Id], [Settings]) VALUES (@p0, @p1)", id, xml))
							db.Db.ExecuteNonQuery(insert, db.Transaction);
				}
				db.CommitTransaction();
			}

			Modified = false;
			return true;
		}
	}
}
