using EvneNo.Server.Data.SqlBuilder;

namespace EvneNo.Server.Data
{
	/// <summary>
	/// A database table: its name and its fields, as SQL names ([Table] and [Table].[Field]).
	/// </summary>
	public abstract class DbTable
	{
		public abstract string RawTableName { get; }

		public string TableName
		{
			get { return SqlHelper.GetSafeName(RawTableName); }
		}

		protected string GetFieldName(string fieldName)
		{
			return SqlHelper.GetFieldName(RawTableName, fieldName);
		}
	}
}
