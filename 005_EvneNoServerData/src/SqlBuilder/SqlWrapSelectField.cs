namespace EvneNo.Server.Data.SqlBuilder
{
    /// <summary>
    /// A field selected inside an expression, such as a function call.
    /// </summary>
    public abstract class SqlWrapSelectField : SqlSelectField
    {
        protected SqlWrapSelectField(string field, string alias)
            : base(field, alias)
        {
        }

        protected SqlWrapSelectField(string field)
            : base(field, null)
        {
        }

        /// <summary>
        /// The expression, with {0} where the field goes.
        /// </summary>
        protected abstract string Wrapper { get; }

        public override string Expression
        {
            get { return Wrapper.Replace("{0}", Field); }
        }
    }
}
