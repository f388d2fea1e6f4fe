/*
 * Enums and flag sets for report processing: report and column options, data ranges, move
 * directions, grid offset kinds and node parent change states.
 */
namespace EvneNo.Console.Processing
{
	using System;
	using System.Web;
	using System.Web.UI.WebControls;

	using EvneNo.Console.Processing.EndpointsData;
	using EvneNo.Console.Processing.Filtering;
	using EvneNo.Console.Processing.Reports;
	using EvneNo.Server.Data;
	using EvneNo.Server.Data.SqlBuilder;


	[Flags]
	internal enum ReportFlags
	{
		ShowInTree = 1,
		FullDataSql = 2
	}

	/// <summary>
	/// The values are powers of two, so they combine with bitwise OR; for example, Sortable |
	/// Hidden is 17.
	/// </summary>
	[Flags]
	public enum ReportColumnFlags
	{
		Sortable = 1,
		Groupable = 2,
		Summary = 4,
		HtmlEscape = 8,
		Hidden = 16
	}

	public enum DataRange
	{
		All,
		Filtered,
		Visible
	}

	public enum MoveDirection
	{
		Up,
		Down
	}

	public enum GridStateOffsetType
	{
		Page,
		Record
	}


	public enum NodeChangeParentInfoState
	{
		Skip,
		Remove,
		Move,
		Copy
	}
}
