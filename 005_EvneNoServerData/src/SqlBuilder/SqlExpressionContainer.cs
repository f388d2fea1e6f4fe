namespace EvneNo.Server.Data.SqlBuilder
{
    /// <summary>
    /// The value modes of the expressions that conditions hold.
    /// </summary>
    public static class SqlExpressionContainer
    {
        /// <summary>
        /// Ids are numbers: they go into the SQL as they are.
        /// </summary>
        public const ValueMode ValueModeIds = ValueMode.Raw;
    }
}
