/*
 * Handler signature for filter panel events; it receives the sender and a FilterPanelEventArgs.
 */
namespace EvneNo.Console.Web
{
	using System;
	using System.Web;

	using EvneNo.Console.Processing.Filtering;


	public delegate void FilterPanelEventHandler (object sender, FilterPanelEventArgs e);
}
