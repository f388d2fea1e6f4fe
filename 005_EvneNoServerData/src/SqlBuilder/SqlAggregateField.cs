/*
 * Describes an aggregate select column whose Wrapper yields a format pattern such as "SUM({0})" or
 * "COUNT(DISTINCT {0})", leaving the {0} placeholder for the field. The aggregate kind is checked
 * against the enum whenever it is set.
 */
using System;
using System.Linq;
using System.Text;

namespace EvneNo.Server.Data.SqlBuilder
{
    public class SqlAggregateField : SqlWrapSelectField
    {
        private SqlAggregateFieldType type;

        public SqlAggregateField(string field, SqlAggregateFieldType type, string alias) : base(field, alias)
        {
            if (!EnumUtility.IsDefined(type))
            {
                throw new ArgumentOutOfRangeException("type");
            }
            this.Type = type;
        }

        /// <summary>
        /// Defaults to COUNT and delegates to the two-argument constructor, so no alias is passed.
        /// </summary>
        public SqlAggregateField(string field)
            : this(field, SqlAggregateFieldType.Count)
        {
        }

        public SqlAggregateField(string field, SqlAggregateFieldType type)
            : base(field)
        {
            this.Type = type;
        }

        public SqlAggregateFieldType Type
        {
            get { return this.type; }
            private set
            {
                // Rejects values outside the enum's defined members, such as a cast integer.
                if (!EnumUtility.IsDefined(value)) { throw new ArgumentOutOfRangeException("value"); }
                this.type = value;
            }
        }

        public bool Distinct { get; set; }

        protected override string Wrapper
        {
            get
            {
                StringBuilder sb = new StringBuilder();

                switch (this.type)
                {
                    case SqlAggregateFieldType.Count:
                        sb.Append("COUNT");
                        break;
                    case SqlAggregateFieldType.Sum:
                        sb.Append("SUM");
                        break;
                    case SqlAggregateFieldType.Max:
                        sb.Append("MAX");
                        break;
                    // Defined members other than Count, Sum and Max pass the setter and fail only
                    // here, when the pattern is read.
                    default:
                        throw new ApplicationException("The aggregate type is unknown.");
                }

                sb.Append("(");

                // With Distinct set and type Max, the result is "MAX(DISTINCT {0})".
                if (this.Distinct) { sb.Append("DISTINCT "); }

                sb.Append("{0})");

                return sb.ToString();
            }
        }
    }
}
