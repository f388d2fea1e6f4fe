/*
 * A boolean select field built on a CASE expression. Each added condition yields TrueValue (1) and
 * the ELSE yields FalseValue (0), so the column is 1 when any added condition holds.
 */
namespace EvneNo.Server.Data.SqlBuilder
{
    public class SqlBoolCaseSelectField : SqlCaseSelectField
    {
        public SqlBoolCaseSelectField(string alias)
            : base(alias)
        {
            ElseValue = FalseValue.ToString();
        }

        public const int TrueValue = 1;
        public const int FalseValue = 0;

        public void AddWhen(string field, SqlComparisonOperator compOperator)
        {
            AddWhen(new SqlCondition(field, compOperator));
        }

        public void AddWhen(string field, SqlComparisonOperator compOperator, ValueMode valueMode, object conditionValue)
        {
            // Wraps the single comparison value in an array, which is the form SqlCondition takes
            // here.
            AddWhen(new SqlCondition(field, compOperator, valueMode, new object[] { conditionValue }));
        }

        public void AddWhen(SqlCondition condition)
        {
            When.Add(new SqlCaseWhenClause(condition, TrueValue.ToString()));
        }
    }
}
