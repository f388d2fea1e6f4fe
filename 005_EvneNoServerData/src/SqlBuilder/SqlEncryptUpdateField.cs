/*
 * Update assignment whose value is the raw SQL that SqlHelper.GetEncryptConvert returns.
 */
namespace EvneNo.Server.Data.SqlBuilder
{
	public class SqlEncryptUpdateField : SqlUpdateField
	{
		public SqlEncryptUpdateField(string field, string value)
			: base(field, ValueMode.Raw, SqlHelper.GetEncryptConvert(value))
		{ }
	}
}
