/*
 * A serializable filter condition on an integer column, published under the contract name "Int".
 * GetSql maps its operator onto the SQL builder's comparison operator and pairs it with the stored
 * value. Clone produces an independent copy for reuse.
 */
using System;
using System.Runtime.Serialization;
using EvneNo.Server.Data;
using EvneNo.Console.Processing;
using EvneNo.Server.Data.SqlBuilder;

namespace EvneNo.Console.Processing.Filtering
{
    [ DataContract( Name="Int", Namespace="http://www.product.example" ) ]
    public class IntFilterCondition : FilterCondition<int, IntConditionOperator>
    {
        public IntFilterCondition()
        {
        }

        public IntFilterCondition( IntFilterItem item )
            : base( item )
        {
        }

        /// <summary>
        /// An int always holds a value, so this condition always counts as having one, even when
        /// the value is 0.
        /// </summary>
        public override bool HasValue 
        { 
            get 
            { 
                return true;
            } 
        }

        public override ISqlWhereClause GetSql( string columnDefinition )
        {
            SqlComparisonOperator op;

            // Each operator maps one-to-one. For example, Greater with Value 5 on a column "Age"
            // produces the condition Age > 5.
            switch( Operator )
            {
                case IntConditionOperator.Equals:
                    op = SqlComparisonOperator.Equals;
                    break;

                case IntConditionOperator.DoesNotEqual:
                    op = SqlComparisonOperator.NotEquals;
                    break;

                case IntConditionOperator.GreaterOrEqual:
                    op = SqlComparisonOperator.GreaterOrEqual;
                    break;

                case IntConditionOperator.Greater:
                    op = SqlComparisonOperator.Greater;
                    break;

                case IntConditionOperator.LessOrEqual:
                    op = SqlComparisonOperator.LessOrEqual;
                    break;

                case IntConditionOperator.Less:
                    op = SqlComparisonOperator.Less;
                    break;

                // Any enum value outside the six listed operators, such as one cast from an
                // arbitrary integer, is rejected here instead of producing SQL.
                default:
                    throw new ApplicationException( "The integer condition's operator value is invalid." );
            }

            return new SqlCondition( columnDefinition, op, Value );
        }

        public override IFilterCondition Clone()
        {
            // Starts from a fresh instance created with the parameterless constructor; UpdateCopy
            // transfers this condition's state onto it.
            return UpdateCopy( new IntFilterCondition() );
        }
    }
}
