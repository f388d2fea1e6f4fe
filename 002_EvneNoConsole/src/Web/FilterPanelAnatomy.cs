namespace EvneNo.Console.Web
{
	using System;
	using System.Web;
	using System.Web.UI;
	using System.Web.UI.HtmlControls;
	using System.Web.UI.WebControls;

	using Coolite.Ext.Web;

	using EvneNo.Console.Processing.Filtering;
	using EvneNo.Web;
}
