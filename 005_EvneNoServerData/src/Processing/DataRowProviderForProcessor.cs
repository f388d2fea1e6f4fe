/*
 * Exposes one DataRow to the data processors by column name and turns database nulls into null on
 * read. Row must be set before indexing.
 */
using System.Data;

namespace EvneNo.Server.Data.Processing
{
    public class DataRowProviderForProcessor:IDataProviderForProcessor
    {
        public DataRow Row { get; set; }
        public object this[string name]
        {
            get
            {

                if (!Row.IsNull(name))
                    return Row[name];

                return null;
            }
            set
            {
                Row[name] = value;
            }
        }
    }
}
