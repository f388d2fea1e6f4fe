/*
 * Event arguments for filter panels: nodes and info come from the constructor, while Config and
 * Filter start empty and handlers fill or replace them.
 */
using System;
using System.Collections.Generic;
using EvneNo.Console.Processing.Filtering;
using EvneNo.Console.Processing.Reports;

namespace EvneNo.Console.Web
{
    public class FilterPanelEventArgs : EventArgs
    {
        public FilterPanelEventArgs(string nodes, string info)
        {
            Nodes = nodes;
            Info = info;
            Config = new List<FilterItem>();
            Filter = new FilterGroup();
        }

        public List<FilterItem> Config { get; set; }
        public string Info { get; private set; }
        public FilterGroup Filter { get; set; }
        public string Nodes { get; set; }
    }

    public class SaveFilterPanelEventArgs : FilterPanelEventArgs
    {
        public SaveFilterPanelEventArgs(string nodes, string info) :
            base(nodes, info)
        {
            // Saved filters are private unless a handler sets another access level.
            Access = SavedFilterAccess.Private;
        }

        public SavedFilterAccess Access { get; set; }
    }
}
