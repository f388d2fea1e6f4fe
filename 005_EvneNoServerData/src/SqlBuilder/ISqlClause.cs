/*
 * Marks a SQL fragment that renders its text through ToString.
 */
namespace EvneNo.Server.Data.SqlBuilder
{
    public interface ISqlClause
    {
        string ToString();
    }
}
