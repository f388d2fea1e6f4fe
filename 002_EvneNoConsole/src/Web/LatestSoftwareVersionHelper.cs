using System;
using System.Web;
using System.Configuration;
using System.Net;
using System.Text.RegularExpressions;
using System.IO;
using EvneNo.Server.Data;
using EvneNo.Server.Data.SqlBuilder;
using System.Data;

namespace EvneNo.Console.Web
{
    /// <summary>
    /// Implements latest FDC.Ent and FDC.Dat version info and methods to download them into the remote server.
    /// </summary>
    public class LatestSoftwareVersionHelper
    {
        #region Properties
        /// <summary>
        /// Gets the software version info source URL.
        /// </summary>
        private string ClientVersionInfoUrl
        {
            get { return ConfigurationManager.AppSettings["ClientVersionInfoUrl"]; }
        }

        /// <summary>
        /// Gets the content server's path.
        /// </summary>
        private string ContentServerPath
        {
            get
            {
                string path = ConfigurationManager.AppSettings["ClientDatContentPath"];

                return HttpContext.Current.Server.MapPath("").Replace("Console", path);
            }
        }

        /// <summary>
        /// Gets the current version of the endpoint (client) software.
        /// </summary>
        public string EntVersion { get; set; }

        /// <summary>
        /// Gets the current version of the endpoint dat file.
        /// </summary>
        public int EntVersionDat { get; set; }

        /// <summary>
        /// Gets the remote endpoint software version.
        /// </summary>
        public string RemoteEntVersion { get; set; }

        /// <summary>
        /// Gets the remote endpoint Dat version.
        /// </summary>
        public int RemoteEntVersionDat { get; set; }

        /// <summary>
        /// Gets a value indicating whether a new Ent version is available.
        /// </summary>
        public bool NewVersionAvailable { get; private set; }

        /// <summary>
        /// Gets a value indicating whether a new Ent Dat is available.
        /// </summary>
        public bool NewDatAvailable { get; private set; }

        /// <summary>
        /// Gets the client download URL.
        /// </summary>
        public string ClientDownloadUrl { get; private set; }

        /// <summary>
        /// Gets the client Dat URL
        /// </summary>
        public string ClientDatUrl { get; private set; }

        /// <summary>
        /// Determines if LatestSoftwareVersionHelper has checked with the remote server even once.
        /// </summary>
        private bool IsCheckedForUpdate { get; set; }
        #endregion Properties

        /// <summary>
        /// Default constructor.
        /// Makes an automatic call to GetLocalVersion method.
        /// </summary>
        public LatestSoftwareVersionHelper()
        {
            using (DataHelper db = new DataHelper())
            {
                GetLocalVersion(db);
            }
        }

        /// <summary>
        /// Constructor that takes DataHelper object.
        /// Makes an automatic call to GetLocalVersion method.
        /// </summary>
        /// <param name="db"> EvneNo.Server.Data.DataHelper object </param>
        public LatestSoftwareVersionHelper(DataHelper db)
        {
            GetLocalVersion(db);
        }

        /// <summary>
        /// Checks for updates from the remote location.
        /// </summary>
        public void CheckForUpdates()
        {
            if (IsCheckedForUpdate)
            {
                return;
            }

            using (WebClient client = new WebClient())
            {
                string info = client.DownloadString(ClientVersionInfoUrl);

                if (ParseInfo(info))
                {
                    Compare();
                    IsCheckedForUpdate = true;
                }
            }
        }

        #region Private Methods

        /// <summary>
        /// Gets the latest LocalSoftwareVersion and LocalDatVersion from the database.
        /// </summary>
        /// <param name="db"> EvneNo.Server.Data.DataHelper object </param>
        private void GetLocalVersion(DataHelper db)
        {
            SqlSelect select = new SqlSelect(DbSchema.LatestSoftwareVersion) { Top = 1 };
            select.AddField(DbSchema.LatestSoftwareVersion.EntVersion);
            select.AddField(DbSchema.LatestSoftwareVersion.EntVersionDat);

            using (RowReader results = new RowReader(select, CommandBehavior.SingleRow, db))
            {
                if (results.Read())
                {
                    EntVersion = results.GetString(0);   //from the "LatestSoftwareVersion" table
                    EntVersionDat = results.GetInt(1);   //from the "LatestSoftwareVersion" table
                    return;
                }
            }

            EntVersion = "0;0";
            EntVersionDat = 0;
            SqlInsert insert = new SqlInsert(DbSchema.LatestSoftwareVersion.TableName);
            insert.AddField(DbSchema.LatestSoftwareVersion.EntVersion, EntVersion);
            insert.AddField(DbSchema.LatestSoftwareVersion.EntVersionDat, EntVersionDat);
            db.ExecuteNonQuery(insert);
        }

        /// <summary>
        /// Iterate through the latest version info and gets the latest version of the FDC.Ent and FDC.Dat
        /// </summary>
        /// <param name="info"> The string that should contain latest version info that is to be parsed</param>
        /// <returns>True if the version info was parsed successfully.</returns>
        private bool ParseInfo(string info)
        {
            Match match = Regex.Match(info, @"\[LatestVersion\]\r\n
					VNum=\d;\d;?\d?\r\n
					HOME=\d;\d;?\d?\r\n
					(ENT=(?<software>\d;\d;?\d?))
					[\w\W]+
					\[LatestVersionDat\]\r\n
					HOME=\d+\r\n
					(ENT=(?<dat>\d+))
					",
                RegexOptions.Compiled | RegexOptions.IgnorePatternWhitespace);

            if (match.Success)
            {
                RemoteEntVersion = match.Groups["software"].Value;  //from the URL
                RemoteEntVersionDat = Int32.Parse(match.Groups["dat"].Value); //from the URL

                Match downloadMatch = Regex.Match(info, @"\[ENT_Download\]\r\n
							DL=(?<dlurl>[\w].*)\r\n
							DLDAT=(?<daturl>[\w].*)",
                              RegexOptions.Compiled | RegexOptions.IgnorePatternWhitespace);

                if (downloadMatch.Success)
                {
                    ClientDownloadUrl = downloadMatch.Groups["dlurl"].Value;
                    ClientDatUrl = downloadMatch.Groups["daturl"].Value;
                }
            }

            return match.Success;
        }

        /// <summary>
        /// Compares FDC.Ent and FDC.Dat local and remote versions.
        /// </summary>
        private void Compare()
        {
            NewVersionAvailable = !EntVersion.Equals(RemoteEntVersion);
            NewDatAvailable = !EntVersionDat.Equals(RemoteEntVersionDat);
        }
        #endregion Private Methods

        #region Public Methods

        /// <summary>
        /// Updates local FDC.Ent.x.x.xxx.exe files with the files from the remote server.
        /// </summary>
        public void UpdateLocalSoftwareVersion()
        {
            CheckForUpdates();
            DownloadFile(false, true);

            using (DataHelper db = new DataHelper())
            {
                string fileName = Path.GetFileName(ClientDownloadUrl.Trim());

                SqlUpdate update = new SqlUpdate(DbSchema.LatestSoftwareVersion);
                update.AddField(DbSchema.LatestSoftwareVersion.EntVersion, RemoteEntVersion);
                update.AddField(DbSchema.LatestSoftwareVersion.FileName, fileName);
                update.Where.Top = true;

                db.ExecuteNonQuery(update);

            }
        }

        /// <summary>
        /// Updates local FDC.Dat.xx.xxx.xxx.dat files with the files from the remote server.
        /// </summary>
        public void UpdateLocalDatVersion()
        {
            CheckForUpdates();
            DownloadFile(true, false);

            using (DataHelper db = new DataHelper())
            {
                string fileName = Path.GetFileName(ClientDatUrl.Trim());

                SqlUpdate update = new SqlUpdate(DbSchema.LatestSoftwareVersion);
                update.AddField(DbSchema.LatestSoftwareVersion.EntVersionDat, RemoteEntVersionDat);
                update.AddField(DbSchema.LatestSoftwareVersion.DatName, fileName);
                update.Where.Top = true;
                db.ExecuteNonQuery(update);
            }
        }

        /// <summary>
        /// Downloads the FDC.Ent and FDC.Dat files from the remote server and puts them in the ContentPath folder.
        /// </summary>
        /// <param name="dat">Whether to download the Dat file.</param>
        /// <param name="client">Whether to download the client software.</param>
        public void DownloadFile(bool dat, bool client)
        {
            using (WebClient webClient = new WebClient())
            {
                if (dat)
                {
                    GetFile(webClient, ClientDatUrl.Trim());
                }
                if (client)
                {
                    GetFile(webClient, ClientDownloadUrl.Trim());
                }

            }
        }
        #endregion Public Methods

        /// <summary>
        /// Downloads a single file into the content server's path.
        /// </summary>
        /// <param name="client">The web client used for the download.</param>
        /// <param name="url">The URL of the file.</param>
        private void GetFile(WebClient client, string url)
        {
            string theFileName = Path.GetFileName(url);

            string serverSavePath = Path.Combine(ContentServerPath, theFileName);
            try
            {
                client.DownloadFile(url, serverSavePath);
            }
            catch (Exception exception)
            {
                DataHelper.HandleException(exception);
                throw;
            }
        }
    }

}
