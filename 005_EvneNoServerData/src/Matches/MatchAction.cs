/*
 * Bit flags for match actions; Active equals None, and General combines bits 0 to 6, leaving out
 * PasswordVault and IgnoreLocation.
 */
using System;

namespace EvneNo.Server.Data.Matches
{
	[Flags]
	public enum MatchAction
	{
		None = 0,
		Active = None,

		Ignore = 1 << 0,
		Quarantine = 1 << 1,
		Recycle = 1 << 2,
		Scrub = 1 << 3,
		Secure = 1 << 4,
		Shred = 1 << 5,
		OpenOrLaunch = 1 << 6,
		PasswordVault = 1 << 7,
		IgnoreLocation = 1 << 8,
		
		General = Ignore | Quarantine | Recycle | Scrub | Secure | Shred | OpenOrLaunch
	}
}
