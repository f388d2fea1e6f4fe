namespace EvneNo.Server.Data.SqlBuilder
{
    /// <summary>
    /// A condition on the text of a field encrypted with the server's pass phrase.
    /// </summary>
    public class SqlDecryptValueCondition : SqlCondition
    {
        public SqlDecryptValueCondition(string field, SqlComparisonOperator comparisonOperator, object value)
            : base(SqlHelper.GetDecryptConvert(field), comparisonOperator, ValueMode.Default, value)
        {
        }
    }
}
