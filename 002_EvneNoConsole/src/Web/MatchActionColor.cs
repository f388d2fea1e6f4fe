/*
 * Named colors for match actions; Default comes first, so it is the zero value.
 */
namespace EvneNo.Console.Web
{
	using System;

	using Coolite.Ext.Web;
	using Coolite.Ext.Web.ScriptConfig;

	using EvneNo.Web;


	public enum MatchActionColor
	{
		Default,
		Red,
		DarkYellow,
		Green,
		Orange,
		DarkGray,
		Brown
	}
}
