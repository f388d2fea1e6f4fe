using System;

namespace EvneNo.Server.Data.Matches
{
	[Flags]
	public enum LocationType
	{
		None = 0,

		File = 1 << 0,
		Email = 1 << 1,
		Registry = 1 << 2,
		Database = 1 << 3,
		Web = 1 << 4,
		HiddenWebData = 1 << 5,

		Processed = 1 << 27,
		ExtractedName = 1 << 28,
		ExtractedIP = 1 << 29,
		Extracted = ExtractedName | ExtractedIP,
		Mapped = 1 << 30,

		Flags = (Processed | Extracted | Mapped),

		// the same values under the names the import uses
		Unknown = None,
		Mail = Email,
		Browser = HiddenWebData,
		RedirectedEndpoint = Processed,
		LocationHost = ExtractedName,
		LocationIpAddress = ExtractedIP,
		NetworkHost = ExtractedName,
		NetworkShare = ExtractedIP,
		Redirected = Mapped,
		// not a kind of location: cleared before a location's type is added to its endpoint's
		Online = 1 << 26,
	}
}
