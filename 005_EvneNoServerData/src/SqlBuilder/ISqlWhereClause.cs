/*
 * A where condition whose SQL text comes from its ToString method.
 */
namespace EvneNo.Server.Data.SqlBuilder
{
    public interface ISqlWhereClause
    {
        string ToString();
    }
}
