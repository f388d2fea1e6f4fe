/*
 * One item of a select list: an expression with an optional alias. Subclasses override Expression
 * to wrap the field.
 */
namespace EvneNo.Server.Data.SqlBuilder
{
    public class SqlSelectField
    {
        public SqlSelectField(string field, string alias)
        {
            Field = field;
            Alias = alias;
        }

        public string Field { get; set; }
        public string Alias { get; set; }

        /// <summary>
        /// The selected expression, without its alias.
        /// </summary>
        public virtual string Expression
        {
            get { return Field; }
        }

        public override string ToString()
        {
            // With no alias the bare expression is written. Otherwise the output is "Expression AS
            // alias", with the alias passed through SqlHelper.GetSafeName.
            if (string.IsNullOrEmpty(Alias))
                return Expression;

            return string.Format("{0} AS {1}", Expression, SqlHelper.GetSafeName(Alias));
        }
    }
}
