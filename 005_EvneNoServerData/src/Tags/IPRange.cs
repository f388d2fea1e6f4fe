using System;

namespace EvneNo.Server.Data.Tags
{
	/// <summary>
	/// The IPv4 addresses an IP range tag holds: its query is "first-last" or one address.
	/// </summary>
	public class IPRange
	{
		private IPRange(uint first, uint last)
		{
			First = first;
			Last = last;
		}

		public uint First { get; private set; }

		public uint Last { get; private set; }

		/// <summary>
		/// The range the text gives; null when the text is no range.
		/// </summary>
		public static IPRange Parse(string text)
		{
			if (string.IsNullOrEmpty(text))
				return null;

			string[] parts = text.Split('-');
			if (parts.Length > 2)
				return null;

			uint? first = ToNumber(ConversionHelper.ParseIPAddress(parts[0].Trim()));
			uint? last = parts.Length == 1 ? first : ToNumber(ConversionHelper.ParseIPAddress(parts[1].Trim()));
			if (first == null || last == null || first > last)
				return null;

			return new IPRange(first.Value, last.Value);
		}

		public bool Contains(byte[] address)
		{
			uint? number = ToNumber(address);
			return number != null && number >= First && number <= Last;
		}

		private static uint? ToNumber(byte[] address)
		{
			if (address == null || address.Length != 4)
				return null;
			return (uint)address[0] << 24 | (uint)address[1] << 16 | (uint)address[2] << 8 | address[3];
		}
	}
}
