/*
 * Attaches integer ids to a field; AllowMultiple lets one field carry several of them.
 */
using System;

namespace EvneNo.Server.Data.Matches
{
	[AttributeUsage(AttributeTargets.Field, Inherited = false, AllowMultiple = true)]
	sealed class IdentityTypeAttribute : Attribute
	{
		public IdentityTypeAttribute(int id)
		{
			Id = id;
		}

		public int Id { get; private set; }
	}
}
