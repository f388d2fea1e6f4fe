namespace EvneNo.Server.Data.SqlBuilder
{
    public enum SqlComparisonOperator
    {
        Equals = 0,
        NotEqualTo,
        Less,
        LessOrEqual,
        Greater,
        GreaterOrEqual,
        In,
        NotIn,
        Like,
        NotLike,
        LikeAny,
        IsNull,
        IsNotNull,
        Between,
        Exists,
        NotExists,
    }
}
