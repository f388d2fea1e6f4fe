/*
 * Turns a raw match location string into the endpoint it belongs to, plus category flags. Process
 * maps the internal kind to a coarse LocationType. It parses database locations through
 * ParseDatabaseLocation and file or web locations through ParseFileLocation, and both end in
 * TryParseUri. It then picks an endpoint by host kind through the importer's endpoint caches. A
 * location that does not parse, or that parses as a plain local path, stays on the endpoint passed
 * in, and any redirection from the importer is applied last.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using EvneNo.Server.Data.Matches;

namespace EvneNo.Services.Processing.MatchDataImport
{
	static class LocationProcessor
	{
		/// <summary>
		/// Checked in this order, and the first key with a non-empty value wins, so a data source
		/// beats a url when both are present.
		/// </summary>
		static readonly string[] OleDbConnectionKeys = { "data source", "project name", "dbq", "server", "srvr", "location", "url" };
		/// <summary>
		/// Finds a path segment that follows a single slash or backslash and is followed by a
		/// doubled separator; the named group starts at that doubled separator, e.g. for
		/// C:\a\b.zip\\inner\x.txt it starts at the \\ after b.zip, while a leading UNC \\host
		/// cannot match at the start.
		/// </summary>
		static readonly Regex ArchiveRx = new Regex(@"(?:^|[^\\/])[\\/][^\\/]+(?<in>(?:\\\\|//).+)", RegexOptions.ExplicitCapture | RegexOptions.Compiled);

		/// <summary>
		/// The flags returned are also added to the chosen endpoint, so calling this changes
		/// endpoint state as well as producing the result.
		/// </summary>
		public static ProcessLocationResult Process(string location, InternalLocationType internalLocationType, EndpointInfo endpoint, MatchDataImporter importer)
		{
			LocationType locationType = MapInternalLocationType(internalLocationType);

			// parse location
			Uri uri = null;
			if (!String.IsNullOrEmpty(location))
			{
				if (locationType == LocationType.Database)
				{
					uri = ParseDatabaseLocation(location);
				}
				else if ((locationType == LocationType.File) || (locationType == LocationType.Web))
				{
					uri = ParseFileLocation(location, locationType, internalLocationType == InternalLocationType.MdbFile);
				}
			}

			// extract location values
			string locHost = null;
			EndpointInfo locEndpoint;
			string locPath = null;
			IPInfo locIpInfo = null;

			if (uri != null) // location is parsed
			{
				// A plain local path such as C:\data\x.doc parses as a file URI with an empty
				// host, so the whole original string is kept as the host key and no host or IP
				// flag is added.
				if (uri.IsLoopback && (uri.HostNameType == UriHostNameType.Basic) && uri.IsFile && !uri.IsUnc) // original location
				{
					locHost = location;
					locEndpoint = endpoint;
				}
				else // not original location
				{
					locHost = uri.Host.Trim();
					if (uri.IsLoopback)
					{
						// we need to make sure to add a separate endpoint for matches found on agent for loopback
						locEndpoint = endpoint;
					}
					else if (uri.HostNameType == UriHostNameType.Dns)
					{
						// A DNS name gets an endpoint looked up or created by name through the
						// importer's cache.
						locEndpoint = importer.EnsureAndCacheEndpoint(locHost, null, null, false);
					}
					else if (uri.HostNameType == UriHostNameType.IPv4)
					{
						// For an IPv4 host the importer supplies both the endpoint and IP info,
						// and that non-null IP info later selects the LocationIpAddress flag.
						locIpInfo = importer.EnsureAndCacheEndpointByIP(locHost, out locEndpoint);
					}
					else
					{
						locEndpoint = endpoint;
					}

					// normalize C$ cases
					if (locationType == LocationType.File && uri.IsUnc)
					{
						if (uri.HostNameType == UriHostNameType.Dns || uri.HostNameType == UriHostNameType.IPv4) // get C$ but not anything else
						{
							string absolutePath = StringProcessors.ChangeSlash(Uri.UnescapeDataString(uri.AbsolutePath));
							// Example: \\srv\C$\dir\f.txt gives an absolute path of \C$\dir\f.txt,
							// where index 1 is the drive letter and indexes 2-3 are "$\", so
							// locPath becomes C:\dir\f.txt; shares not shaped like this leave
							// locPath null.
							if (absolutePath.Length > 3 && absolutePath[0] == '\\' && absolutePath.Substring(2, 2).Equals(@"$\", StringComparison.Ordinal)) // longer than \\X\X + \
							{ // possibly C$
								char driveChar = Char.ToUpper(absolutePath[1]);
								if (driveChar >= 'A' && driveChar <= 'Z') // is drive letter
								{ // it's C$
									StringBuilder localPath = new StringBuilder();
									localPath.Append(absolutePath[1]);
									localPath.Append(@":\");
									localPath.Append(absolutePath.Substring(4));
									locPath = localPath.ToString();
								}
							}
						}
					}

					// Only reached for parsed, non-local locations; the IP flag wins whenever IPv4
					// lookup produced IP info.
					locationType |= locIpInfo != null ? LocationType.LocationIpAddress : LocationType.LocationHost;
				}
			}
			else
			{
				// Unparsed locations, including every Mail, Browser, Registry and Unknown kind,
				// keep the raw string as host and stay on the caller's endpoint.
				locHost = location;
				locEndpoint = endpoint;
			}

			// redirect to redirection endpoint, if any
			locationType |= LocationType.RedirectedEndpoint;
			// RedirectedEndpoint is set on every path before the lookup; Redirected is added only
			// when MapEndpoint returns an endpoint, which then replaces the one chosen above.
			EndpointInfo redirEndpoint = importer.MapEndpoint(locHost, endpoint);
			if (redirEndpoint != null)
			{
				locationType |= LocationType.Redirected;
				locEndpoint = redirEndpoint;
			}

			// update location types
			locEndpoint.AddLocationType(locationType);

			return new ProcessLocationResult(locEndpoint.Id, locationType, locPath, locIpInfo);
		}

		/// <summary>
		/// Collapses the detailed source kinds into the categories Process acts on; only File,
		/// Database and Web ever reach URI parsing, and any kind not listed maps to Unknown.
		/// </summary>
		public static LocationType MapInternalLocationType(InternalLocationType type)
		{
			switch (type)
			{
				case InternalLocationType.WinMail:
				case InternalLocationType.WinMailAttach:
				case InternalLocationType.OutlookMail:
				case InternalLocationType.OutlookMailAttach:
				case InternalLocationType.ThunderbirdMail:
				case InternalLocationType.ThunderbirdMailAttach:
				case InternalLocationType.MboxMail:
				case InternalLocationType.MboxMailAttach:
					return LocationType.Mail;

				case InternalLocationType.Ps:
				case InternalLocationType.Firefox:
					return LocationType.Browser;

				case InternalLocationType.Reg:
					return LocationType.Registry;

				case InternalLocationType.ArchiveFile:
				case InternalLocationType.File:
				case InternalLocationType.MdbFile:
					return LocationType.File;

				case InternalLocationType.Dbs:
					return LocationType.Database;

				case InternalLocationType.WebUrl:
					return LocationType.Web;

				default:
					return LocationType.Unknown;
			}
		}

		/// <summary>
		/// For Access files a trailing " [Table]" is dropped first, then anything from an embedded
		/// archive member onward is cut off, so only the outer container path is parsed.
		/// </summary>
		internal static Uri ParseFileLocation(string location, LocationType locationType, bool isMsAccess)
		{
			if (isMsAccess)
			{
				RemoveTableFromLocation(ref location);
			}

			Match match = ArchiveRx.Match(location);
			if (match.Success && match.Groups.Count == 2)
			{
				// remove in from path and extract url
				location = location.Substring(0, match.Groups[1].Index);
			}

			// A File location must yield a file URI and a Web location an http or https URI; a
			// mismatch returns null and Process keeps the raw string.
			Uri uri = TryParseUri(location);

			// browser history isn't file
			if (uri != null && uri.IsFile != (locationType == LocationType.File)) return null;
			return uri;
		}

		/// <summary>
		/// Example: "Provider=SQLOLEDB;Data Source=(local)\SQLEXPRESS" splits into a
		/// case-insensitive key map and returns "localhost\SQLEXPRESS"; pairs without '=' are
		/// ignored and a repeated key keeps its last value.
		/// </summary>
		internal static string ParseOleDbConnectionString(string connectionString)
		{
			if (String.IsNullOrEmpty(connectionString)) return null;

			Dictionary<string, string> keyValues = new Dictionary<string, string>(StringComparer.CurrentCultureIgnoreCase);
			List<string> keyValuePairs = connectionString.Split(';').ToList();
			foreach (string keyValuePair in keyValuePairs)
			{
				int index = keyValuePair.IndexOf('=');
				if (index != -1) keyValues[keyValuePair.Substring(0, index).Trim()] = keyValuePair.Substring(index + 1).Trim();
			}

			// Strings with neither a provider nor a url key are treated as not being connection
			// strings.
			if (!keyValues.ContainsKey("provider") && !keyValues.ContainsKey("url")) return null;

			foreach (string connectionKey in OleDbConnectionKeys)
			{
				string value;
				if (keyValues.TryGetValue(connectionKey, out value) && !String.IsNullOrEmpty(value))
				{
					int indexOfLocal = value.IndexOf("(local)", StringComparison.CurrentCultureIgnoreCase);
					if (indexOfLocal == -1)
					{
						return value;
					}
					StringBuilder sb = new StringBuilder();
					sb.Append(value.Substring(0, indexOfLocal));
					sb.Append("localhost");
					sb.Append(value.Substring(indexOfLocal + "(local)".Length));
					return sb.ToString();
				}
			}

			return null;
		}

		/// <summary>
		/// Example: "sql-server\instance,1433" loses its leading backslashes, is cut at the first
		/// backslash, slash or comma, and becomes "\\sql-server".
		/// </summary>
		internal static string ProcessServerName(string location)
		{
			// OleDB connection string: e.g.: \\sql-server\\Northwind.mdb[Customers]
			// hosting string: e.g.: sql-server\\instance,1433
			string serverName = location.TrimStart(new[] { '\\' });
			int indexOf = serverName.IndexOfAny(new[] { '\\', '/', ',' });
			if (indexOf != -1)
			{
				serverName = serverName.Substring(0, indexOf);
			}
			return serverName.Insert(0, @"\\");
		}

		/// <summary>
		/// Example: "C:\db\n.mdb [Customers]" becomes "C:\db\n.mdb"; the bracket must end the
		/// string and be preceded by a space.
		/// </summary>
		internal static void RemoveTableFromLocation(ref string location)
		{
			if (location.EndsWith("]"))
			{
				int indexOfTable = location.LastIndexOf(" [");
				if (indexOfTable != -1)
				{
					location = location.Substring(0, indexOfTable).Trim();
				}
			}
		}

		/// <summary>
		/// A connection string yields its server value, tried first as a URI and then reduced to a
		/// \\server form; anything else is parsed directly after dropping a table suffix.
		/// </summary>
		internal static Uri ParseDatabaseLocation(string location)
		{
			string adoConnectionPath = ParseOleDbConnectionString(location);
			if (String.IsNullOrEmpty(adoConnectionPath))
			{
				RemoveTableFromLocation(ref location);
				return TryParseUri(location);
			}

			Uri uri = TryParseUri(adoConnectionPath);

			if (uri == null)
				return TryParseUri(ProcessServerName(adoConnectionPath.Trim()));

			return uri;
		}

		/// <summary>
		/// Accepts only absolute file, http or https URIs, and rejects IPv6 and unrecognized host
		/// names so that Process sees only DNS, IPv4, basic or loopback hosts.
		/// </summary>
		internal static Uri TryParseUri(string uriString)
		{
			if (String.IsNullOrEmpty(uriString)) return null;

			Uri uri;
			if (!Uri.TryCreate(uriString, UriKind.Absolute, out uri)) return null;

			if (!uri.IsAbsoluteUri ||
				((uri.Scheme != Uri.UriSchemeFile) && (uri.Scheme != Uri.UriSchemeHttp) && (uri.Scheme != Uri.UriSchemeHttps)) ||
				(uri.HostNameType == UriHostNameType.IPv6) || (uri.HostNameType == UriHostNameType.Unknown)) return null;

			return uri;
		}
	}
}
