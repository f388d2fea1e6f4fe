/*
 * Enums for the kinds of endpoint tree node, the modes for loading nodes and where data goes.
 */
namespace EvneNo.Console.Processing.EndpointsData
{
	using System;
	using System.Data.Common;

	using EvneNo.Server.Data;


	public enum NodeType
	{
		Invalid,
		Root,
		SimpleTag,
		DynamicTag,
		Endpoint,
		AllEndpoints
	}

	public enum LoadNodesMode
	{
		Endpoints,
		Policy,
		SimpleTags
	}

	public enum DataDestination
	{
		View,
		Export,
		/// <summary>
		/// Grid has the same underlying value as View, so the two compare equal.
		/// </summary>
		Grid = View
	}
}
