/*
 * A join whose SQL text is obtained through its ToString method.
 */
namespace EvneNo.Server.Data.SqlBuilder
{
    public interface ISqlJoin
    {
        string ToString();
    }
}
