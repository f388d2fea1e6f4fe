/*
 * Groups one search's details, built from a key-value dictionary, with a list of endpoint import
 * data that starts empty and is filled by callers.
 */
using System.Collections.Generic;
using EvneNo.Server.Data;
using EvneNo.Server.Data.Matches;
using EvneNo.Server.Data.ServiceJobs;

namespace EvneNo.Services.Processing.MatchDataImport
{
	internal class Details
	{
		public Details(Dictionary<string, string> detailsValues)
		{
			SearchDetails = new DetailsImportData(detailsValues);
			Endpoints = new List<EndpointImportData>();
		}

		public DetailsImportData SearchDetails { get; private set; }

		public List<EndpointImportData> Endpoints { get; private set; }
	}
}
