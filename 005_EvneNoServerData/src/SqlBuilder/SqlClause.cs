namespace EvneNo.Server.Data.SqlBuilder
{
    public enum SqlClause
    {
        Select,
        From,
        Where,
        GroupBy,
        Having,
        OrderBy,
    }
}
