using System;

namespace EvneNo.Server.Data.Processing
{
	[Flags]
	public enum SearchDirection
	{
		Up = 1,
		Down = 2,
		Both = Up | Down,

		// The tag and its parents
		ItemAndParents = Up
	}
}
