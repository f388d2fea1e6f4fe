/*
 * Lists comparison operators numbered 0 to 15, starting from Equals. The aliases after NotExists
 * add names but no values, so Is equals IsNull (11) and IsEqualToAny equals In (6).
 */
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
        // the same operators under the names their callers use
        Equal = Equals,
        EqualTo = Equals,
        EqualsTo = Equals,
        IsEqualTo = Equals,
        NotEqual = NotEqualTo,
        NotEquals = NotEqualTo,
        DoesNotEqual = NotEqualTo,
        LessThan = Less,
        GreaterEquals = GreaterOrEqual,
        IsEqualToAny = In,
        Is = IsNull,
    }
}
