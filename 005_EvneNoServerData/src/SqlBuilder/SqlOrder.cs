/*
 * One ORDER BY item: a field and a direction, written as "Field ASC" or "Field DESC". Ascending is
 * the default.
 */
using System;

namespace EvneNo.Server.Data.SqlBuilder
{
    [Serializable]
    public class SqlOrder
    {
        public SqlOrder(string field)
            : this(field, true)
        {
        }

        public SqlOrder(string field, bool ascending)
        {
            // An empty field is rejected only here, because the setters do not check their values.
            if (string.IsNullOrEmpty(field))
                throw new ArgumentException("field is null or empty.", "field");

            Field = field;
            Ascending = ascending;
        }

        public string Field { get; set; }
        public bool Ascending { get; set; }

        public override string ToString()
        {
            return Field + (Ascending ? " ASC" : " DESC");
        }
    }
}
