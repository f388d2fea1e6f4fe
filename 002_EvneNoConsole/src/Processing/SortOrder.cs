/*
 * A serializable list of SqlOrder entries whose field names can be rewritten in place. The
 * dictionary overload of UpdateFields wraps the lookup in a function that returns null for unknown
 * keys, and the function overload changes a field only on a non-null result. AddToList appends
 * every entry to another list and returns false when the list is empty.
 */
using System;
using System.Collections.Generic;
using EvneNo.Server.Data.SqlBuilder;

namespace EvneNo.Console.Processing
{
    [Serializable]
    public class SortOrder : List<SqlOrder>
    {
        public void UpdateFields(Dictionary<string, string> map)
        {
            if (map == null)
                throw new ArgumentNullException("map", "map is null.");

            UpdateFields(delegate(string field)
            {
                // The field parameter doubles as the out variable; on a miss null is returned, so
                // that entry keeps its field.
                return map.TryGetValue(field, out field) ? field : null;
            });
        }

        public void UpdateFields(Func<string, string> func)
        {
            if (func == null)
                throw new ArgumentNullException("func", "func is null.");

            foreach (var order in this)
            {
                var mappedField = func(order.Field);
                if (mappedField != null)
                    order.Field = mappedField;
            }
        }

        public bool AddToList(List<SqlOrder> list)
        {
            if (Count == 0)
                return false;

            // The target list receives these same SqlOrder instances, so later UpdateFields calls
            // also change its entries.
            list.AddRange(this);
            return true;
        }
    }
}
