/*
 * Tags a field with a MaskType that reflection can read back; it applies once per field and is not
 * inherited.
 */
using System;

namespace EvneNo.Server.Data.Matches
{
	[AttributeUsage(AttributeTargets.Field, Inherited = false)]
	sealed class MaskTypeAttribute : Attribute
	{
		public MaskTypeAttribute(MaskType type)
		{
			Type = type;
		}

		public MaskType Type { get; private set; }
	}
}
