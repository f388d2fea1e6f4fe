/*
 * Handler signature for save filter panel events; it takes the sender and a
 * SaveFilterPanelEventArgs.
 */
namespace EvneNo.Console.Web
{
	using System;

	using EvneNo.Console.Processing.Reports;


	public delegate void SaveFilterPanelEventHandler (object sender, SaveFilterPanelEventArgs e);
}
