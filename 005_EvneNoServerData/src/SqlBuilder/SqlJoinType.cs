/*
 * Three join kinds, and the three Left aliases all share the value 1.
 */
namespace EvneNo.Server.Data.SqlBuilder
{
    public enum SqlJoinType
    {
        Inner,
        Left,
        Right,
        LeftOuter = Left,
        LeftOuterJoin = Left,
        OuterJoin = Left,
    }
}
