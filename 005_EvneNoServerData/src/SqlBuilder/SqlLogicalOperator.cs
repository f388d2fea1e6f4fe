/*
 * Two logical operators, with And as 0 and Or as 1.
 */
namespace EvneNo.Server.Data.SqlBuilder
{
    public enum SqlLogicalOperator
    {
        And,
        Or,
    }
}
