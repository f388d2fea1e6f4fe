/*
 * Code-behind for a filter user control whose toolbar, text field and clear button are declared in
 * the designer part; Page_Load does no work, and the one member added here is the settable Section
 * string.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using Coolite.Ext.Web;
using EvneNo.Web;
using EvneNo.Server.Data.SqlBuilder;
using EvneNo.Server.Data;
using EvneNo.Console.Processing;
using EvneNo.Server.Data.Tags;

namespace EvneNo.Console.Controls
{
	public partial class TreeFilter : UserControl
	{
		#region Life Cycle

		protected void Page_Load(object sender, EventArgs e)
		{
		}

		#endregion Life Cycle

		#region Public Properties

		public string Section { get; set; }

		#endregion Public Properties
	}
}
