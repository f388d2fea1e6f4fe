namespace EvneNo.Server.Data.SqlBuilder
{
    /// <summary>
    /// A field encrypted with the server's pass phrase, selected as its text.
    /// </summary>
    public class SqlDecryptSelectField : SqlWrapSelectField
    {
        public SqlDecryptSelectField(string field)
            : base(field)
        {
        }

        public SqlDecryptSelectField(string field, string alias)
            : base(field, alias)
        {
        }

        protected override string Wrapper
        {
            get { return SqlHelper.GetDecryptConvert("{0}"); }
        }
    }
}
