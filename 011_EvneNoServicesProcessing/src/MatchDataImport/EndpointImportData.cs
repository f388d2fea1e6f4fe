using System;
using System.Collections.Generic;

namespace EvneNo.Services.Processing.MatchDataImport
{
	/// <summary>
	/// An endpoint row of a match data file.
	/// </summary>
	internal class EndpointImportData
	{
		static readonly char[] ListSeparators = { ',', ';', ' ' };

		public EndpointImportData(int id, string name, string ipAddress, string macAddress)
		{
			Id = id;
			Name = name;
			IPAddress = SplitList(ipAddress);
			MacAddress = SplitList(macAddress);
		}

		public int Id { get; private set; }

		public string Name { get; private set; }

		public List<string> IPAddress { get; private set; }

		public List<string> MacAddress { get; private set; }

		public string ClientVersion { get; set; }

		public string Platform { get; set; }

		/// <summary>
		/// The endpoint that searched (the agent reports its own version); the others are the hosts it found data on.
		/// </summary>
		public bool IsDefault
		{
			get { return !String.IsNullOrEmpty(ClientVersion); }
		}

		static List<string> SplitList(string value)
		{
			return new List<string>((value ?? String.Empty).Split(ListSeparators, StringSplitOptions.RemoveEmptyEntries));
		}
	}
}
