/*
 * Pulls dialog parameters out of Coolite AJAX requests: an optional row id with a new-row flag,
 * and an endpoint id taken from a tree node id.
 */
using System;
using Coolite.Ext.Web;
using EvneNo.Console.Processing.EndpointsData;

namespace EvneNo.Console.Web
{
    public static class UIHelper
    {
        /// <summary>
        /// An absent or non-numeric "data" gives a null id, and isNew is true only for the exact
        /// text "1". When saving, a new row drops the id and an existing row without one throws.
        /// For example, data "42", isNew "0" and onSave true return 42.
        /// </summary>
        public static int? GetExcludeDialogParams(AjaxEventArgs e, out bool isNew, bool onSave = false)
        {
            string param = e.ExtraParams["data"];
            int? id = null;
            int parsed;

            if (!string.IsNullOrEmpty(param) && int.TryParse(param, out parsed))
                id = parsed;

            param = e.ExtraParams["isNew"];
            isNew = !string.IsNullOrEmpty(param) && param == "1";

            if (onSave)
            {
                if (isNew)
                    id = null;
                else if (!id.HasValue)
                    throw new ApplicationException("The ID of the existing row was not provided.");
            }

            return id;
        }

        public static int GetEndpointId(AjaxEventArgs e)
        {
            int id;

            // Any node type other than Endpoint is rejected.
            if (NodesIdsHelper.ParseNodeId(e.ExtraParams["data"], out id) != NodeType.Endpoint)
                throw new ApplicationException("Invalid node retrieved.");

            return id;
        }
    }
}
