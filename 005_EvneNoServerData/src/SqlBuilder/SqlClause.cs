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
        Order = OrderBy,
        // TOP, DISTINCT and the selected columns all stand in the SELECT clause that the parser splits off
        Top = Select,
        Distinct = Select,
        Totals = Select,
    }
}
