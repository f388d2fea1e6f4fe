using System;
using System.Web.UI;
using Coolite.Ext.Web;
using EvneNo.Console.Web;

namespace EvneNo.Console.Controls
{
	public class MatchDataHistory : UserControl
	{
		protected Coolite.Ext.Web.Store store;
		protected Coolite.Ext.Web.Window dialog;
		protected Coolite.Ext.Web.GridPanel grid;

		#region Page and Page Control Events
		/// <summary>
		/// Page load event.
		/// </summary>
		/// <param name="sender">Event source.</param>
		/// <param name="e">Event arguments.</param>
		protected void Page_Load( object sender, EventArgs e )
		{
		}
		#endregion Page and Page Control Events

		#region Store Event Handlers
		/// <summary>
		/// Occurs when store data is refreshed.
		/// </summary>
		/// <param name="sender">The event source.</param>
		/// <param name="e">Event arguments.</param>
		protected void StoreOnRefreshData( object sender, StoreRefreshDataEventArgs e )
		{
			try
			{
				store.DataSource = EndpointsControlsHandler.GetMatchDataHistory( e );
				store.DataBind();
			}
			catch( Exception ex )
			{
				ExceptionHelper.HandleException( ex, true );
			}
		}
		#endregion Store Event Handlers
	}
}
