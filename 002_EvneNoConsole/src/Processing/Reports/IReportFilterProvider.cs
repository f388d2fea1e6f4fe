/*
 * Contract for types that add a filter to a parsed SQL select, given a DataHelper.
 */
namespace EvneNo.Console.Processing.Reports
{
	using System;

	using EvneNo.Server.Data;
	using EvneNo.Server.Data.SqlBuilder;


	public interface IReportFilterProvider
	{
		void InjectFilter (DataHelper db, SqlParsedSelect sql);
	}
}
