/*
 * Delegate type that takes a filter condition and a SQL where clause and returns a where clause.
 */
namespace EvneNo.Console.Processing.Filtering
{
	using System;
	using System.Web;
	using System.Web.SessionState;

	using EvneNo.Server.Data.SqlBuilder;

	public delegate ISqlWhereClause FilterGroupSqlProcessor (IFilterCondition condition, ISqlWhereClause clause);
}
