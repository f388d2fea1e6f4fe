/*
 * Declares what every filter condition offers: its FilterItem, an ID, an SQL where clause for a
 * column, and a copy, plus the kinds of date filter.
 */
namespace EvneNo.Console.Processing.Filtering
{
	using System;

	using EvneNo.Server.Data.SqlBuilder;


	public interface IFilterCondition
	{
		bool					HasValue { get; }

		FilterItem				Item { get; set; }

		int						Id { get; }

		int						GetValidId ();

		ISqlWhereClause			GetSql (string columnDefinition);

		IFilterCondition		Clone ();
	}


	public enum DateFilterType
	{
		Nothing,
		Date,
		Integer,
		/// <summary>
		/// None and Absolute share the values of Nothing and Date, so each pair compares equal.
		/// </summary>
		None = Nothing,
		Absolute = Date
	}
}
