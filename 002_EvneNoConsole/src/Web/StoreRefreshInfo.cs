/*
 * Collects the paging, sort, grouping, filter and data parameters that a Coolite store sends on
 * refresh. It keeps the event arguments so the total row count can be read and written through
 * Total. The constructor resets that total to 0 and builds the sort order with the group column
 * first.
 */
using System;
using System.Collections.Generic;
using Coolite.Ext.Web;
using EvneNo.Console.Processing;
using EvneNo.Server.Data.SqlBuilder;
using EvneNo.Web;

namespace EvneNo.Console.Web
{
    [Serializable]
    public class StoreRefreshInfo
    {
        #region Members

        private readonly StoreRefreshDataEventArgs e;

        #endregion

        #region Properties

        public string Data { get; set; }

        public string Filter { get; set; }

        public int Start { get; private set; }

        public int Limit { get; private set; }

        public SortOrder Order { get; private set; }

        public string GroupBy { get; private set; }

        #endregion

        #region Methods

        /// <summary>
        /// Replaces GroupBy with its mapped name when the map has an entry for it; the sort order
        /// built by the constructor is left unchanged. A null GroupBy makes the dictionary lookup
        /// throw ArgumentNullException.
        /// </summary>
        public void UpdateGroupBy(Dictionary<string, string> map)
        {
            if (map == null)
            {
                throw new ArgumentNullException("map", "map is null.");
            }

            string updatedGroupBy;

            if (map.TryGetValue(GroupBy, out updatedGroupBy))
            {
                GroupBy = updatedGroupBy;
            }
        }

        #endregion

        #region Public methods

        public bool HasGroupBy
        {
            get
            {
                return !string.IsNullOrEmpty(GroupBy);
            }
        }

        public int PageIndex
        {
            get
            {
                // Zero-based page number; for example, Start 100 with Limit 50 gives 2. A Limit of
                // 0 throws DivideByZeroException.
                return Start / Limit;
            }
        }

        public bool HasFilter
        {
            get
            {
                return !string.IsNullOrEmpty(Filter);
            }
        }

        public bool HasData
        {
            get
            {
                return !string.IsNullOrEmpty(Data);
            }
        }

        public int Total
        {
            get
            {
                return e.TotalCount;
            }
            set
            {
                e.TotalCount = value;
            }
        }

        #endregion

        #region Constructor

        public StoreRefreshInfo(StoreRefreshDataEventArgs e)
        {
            this.e = e;
            e.TotalCount = 0;

            Data = e.Parameters["data"];
            Filter = e.Parameters["filter"];
            Start = e.Start;
            Limit = e.Limit;

            Order = new SortOrder();
            GroupBy = e.Parameters["groupBy"];
            if (HasGroupBy)
            {
                Order.Add(new SqlOrder(GroupBy, true));
            }
            // The group column sorts ascending first, and the requested sort is added after it
            // unless it names the same column. For example, groupBy Name with sort Name descending
            // leaves only Name ascending.
            if (!string.IsNullOrEmpty(e.Sort))
            {
                if ((Order.Count == 0) || (GroupBy != e.Sort))
                {
                    Order.Add(new SqlOrder(e.Sort, CooliteHelper.IsAscendingSort(e.Dir)));
                }
            }
        }

        #endregion

    }
}
