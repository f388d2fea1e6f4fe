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
        // The selected columns with their TOP, DISTINCT and totals stand in the SELECT clause that the parser splits
        // off; a count or a summary over a report's SQL empties it (Order)
        Order = Select,
        Top = Select,
        Distinct = Select,
        Totals = Select,
    }
}
