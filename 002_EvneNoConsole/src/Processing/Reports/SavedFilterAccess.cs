/*
 * Access levels for a saved filter. The values 0, 1 and 2 are set explicitly, so they stay fixed
 * even if the members are reordered.
 */
namespace EvneNo.Console.Processing.Reports
{
	using System;
	using System.Web;

	using Coolite.Ext.Web;

	using EvneNo.Console.Processing.EndpointsData;
	using EvneNo.Console.Processing.Filtering;
	using EvneNo.Server.Data;
	using EvneNo.Server.Data.SqlBuilder;
	using EvneNo.Web;


	public enum SavedFilterAccess
	{
		Private = 0,
		ForRoles = 1,
		Public = 2
	}
}
