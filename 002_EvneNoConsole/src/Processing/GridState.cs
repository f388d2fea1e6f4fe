/*
 * Holds paging, sort order and filter for a grid; the stored offset is read back as a record
 * position.
 */
using EvneNo.Console.Processing.Filtering;
using EvneNo.Server.Data.SqlBuilder;

namespace EvneNo.Console.Processing
{
    public class GridState
    {
        protected int offset;
        public GridState()
        {
            offset = PageSize = 0;
            Order = new SortOrder();
            Filter = null;
            OffsetType = GridStateOffsetType.Page;
        }

        public int PageSize { get; set; }
        /// <summary>
        /// With OffsetType Page, offset 3 and PageSize 50 give 150, while Record gives 3; PageSize
        /// or offset at zero or below gives 0.
        /// </summary>
        public int Offset
        {
            get
            {
                if (PageSize <= 0 || offset <= 0)
                    return 0;

                if (OffsetType == GridStateOffsetType.Record)
                    return offset;

                return offset*PageSize;
            }
            set { offset = value; }
        }
        public GridStateOffsetType OffsetType { get; set; }
        public FilterGroup Filter { get; set; }
        public SortOrder Order { get; set; }
    }
}
