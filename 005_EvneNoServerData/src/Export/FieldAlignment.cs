/*
 * Serializable horizontal alignment for exported fields; Right is zero, so it is the default
 * value.
 */
using System;
using System.Runtime.Serialization;

namespace EvneNo.Server.Data.Export
{
	[DataContract(Namespace = "http://www.evneno.com/Services/Console")]
	public enum FieldAlignment
	{
		[EnumMember]
		Right = 0,

		[EnumMember]
		Left = 1,

		[EnumMember]
		Center = 2
	}
}
