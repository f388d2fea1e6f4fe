/*
 * Two apply kinds, with Cross as 0 and Outer as 1.
 */
namespace EvneNo.Server.Data.SqlBuilder
{
    public enum SqlApplyType
    {
        Cross,
        Outer,
    }
}
