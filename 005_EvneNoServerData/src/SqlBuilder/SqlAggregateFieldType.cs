/*
 * Three aggregate kinds, numbered 0 to 2 in declaration order.
 */
namespace EvneNo.Server.Data.SqlBuilder
{
    public enum SqlAggregateFieldType
    {
        Count,
        Sum,
        Max,
    }
}
