using System;
using Coolite.Ext.Web;
using EvneNo.Console.Controls;
using EvneNo.Console.Processing.EndpointsData;

namespace EvneNo.Console.Dialogs
{
	/// <summary>
	/// Picks tags and endpoints from the endpoints tree (with check boxes); the client passes the load mode.
	/// </summary>
	public class DataSelectorDialog : System.Web.UI.UserControl
	{
		protected Window dialog;
		protected TreePanel treePanel;
		protected Button okButton;

		protected void Page_Load(object sender, EventArgs e)
		{
			if (!Page.IsPostBack)
			{
				TreeNode root = new TreeNode("root", string.Empty, Icon.None);
				root.Expanded = true;
				root.AllowDrop = false;
				root.AllowDrag = false;
				treePanel.Root.Add(root);
			}
		}

		protected void TreeNodeLoad(object sender, NodeLoadEventArgs e)
		{
			LoadNodesMode mode;
			if (!Enum.TryParse(e.ExtraParams["mode"], true, out mode))
				mode = LoadNodesMode.Endpoints;

			EndpointsTree.LoadNodes(e, true, mode);
		}
	}
}
