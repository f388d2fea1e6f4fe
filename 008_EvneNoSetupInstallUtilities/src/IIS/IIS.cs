using System;
using System.Collections.Generic;
using System.DirectoryServices;
using System.Runtime.InteropServices;
using System.Diagnostics;
using System.IO;
using Microsoft.Web.Administration;
using System.Management;

namespace EvneNo.Setup.InstallUtilities.IIS
{
    /// <summary>
    /// Values equal the registry MajorVersion, so GetIISVersion's cast maps 6 and 7 directly. Other
    /// numbers, such as 10, become unnamed values.
    /// </summary>
    public enum IISVersion
    {
        Unsupported = 0,
        IIS6 = 6,
        IIS7 = 7
    }

    public abstract class IISTool
    {
        public abstract bool ListSites(out List<Site> sites);

        /// <summary>
        /// A missing InetStp key or MajorVersion value throws inside the try and gives Unsupported,
        /// and a non-numeric value parses to 0. The number is cast without a range check.
        /// </summary>
        public static IISVersion GetIISVersion()
        {
            try
            {
                // Get the IIS Version
                Microsoft.Win32.RegistryKey iis = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\\Microsoft\\InetStp", false);

                int version = 0;
                int.TryParse(iis.GetValue("MajorVersion").ToString(), out version);

                return (IISVersion)version;
            }
            catch
            {
                return IISVersion.Unsupported;
            }
        }

        /// <summary>
        /// Always true for IIS 6. Otherwise it is true exactly when the ADSICompatibility value
        /// exists, whatever its number, because a missing key or value throws and the catch returns
        /// false.
        /// </summary>
        public static bool HasMetabaseCompatibility()
        {
            if (GetIISVersion() == IISVersion.IIS6)
                return true;

            try
            {
                Microsoft.Win32.RegistryKey key = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\\Microsoft\\InetStp\\Components");
                var result = key.GetValue("ADSICompatibility").ToString();
                int value = 0;
                int.TryParse(result, out value);

                if (result != null)
                    return true;
                else
                    return false;
            }
            catch
            {
                return false;
            }

        }

        /// <summary>
        /// True for any nonzero version, including versions for which GetIISTool returns null.
        /// </summary>
        public static bool IsIISInstalled()
        {
            return GetIISVersion() == IISVersion.Unsupported ? false : true;
        }

        /// <summary>
        /// Returns a new tool on each call; building IIS7 throws if appcmd.exe is missing.
        /// </summary>
        public static IISTool GetIISTool()
        {
            var version = GetIISVersion();

            switch (version)
            {

                case IISVersion.IIS6: return new IIS6();
                case IISVersion.IIS7: return new IIS7();
                case IISVersion.Unsupported:
                default: return null;
            }
        }

        /// <summary>
        /// Parses the strings in order and stops at the first nonzero port, e.g. {":0:", ":443:"}
        /// returns port 443. If no port is nonzero, the last parsed binding is returned, and an
        /// empty array gives port 0 with null IP and Header. Each element must be a string.
        /// </summary>
        public static Binding getSingleBinding(object[] bindingInfos)
        {
            Binding result = new Binding();

            foreach (string binding in bindingInfos)
            {
                result = parseBindingInfo(binding);
                if (result.Port != 0) break;
            }

            return result;
        }

        /// <summary>
        /// Splits on ':' into IP, port and host header, e.g. "*:8080:" gives IP *, Port 8080 and an
        /// empty Header. The input needs at least three parts. A non-numeric or negative port
        /// leaves 0.
        /// </summary>
        public static Binding parseBindingInfo(string bindingInfo)
        {
            Binding result = new Binding();
            var strs = bindingInfo.Split(':');
            if (strs.Length > 0)
            {
                result.IP = strs[0] ?? "*";
                result.Header = strs[2] ?? string.Empty;

                uint port = 0;
                uint.TryParse(strs[1], out port);
                result.Port = port;
            }

            return result;
        }

        public abstract string AnonymousWebUser
        {
            get;
        }

        public abstract string AnonymousWebUserDomain
        {
            get;
        }

        public abstract bool CreateBackup(string backupName);

        public abstract bool RestoreBackup(string backupName);

        public abstract bool DeleteBackup(string backupName);

    }

    public class Binding
    {
        public string IP { get; set; }

        public uint Port { get; set; }

        public string Header { get; set; }
    }

    public class Site
    {
        public string SiteName { get; set; }

        public Binding HttpBinding { get; set; }

        public Binding HttpsBinding { get; set; }
    }

    public class IIS6 : IISTool
    {
        private const string ADSPath = "IIS://localhost";

        public IIS6()
        {

        }

        /// <summary>
        /// Turns each IIsWebServer child of W3SVC that has a nonempty ServerComment into a Site.
        /// The binding properties can come back as one string or as an object array, so both shapes
        /// are handled. The finally disposes each child even when reading its properties throws,
        /// but that exception still leaves the method.
        /// </summary>
        public override bool ListSites(out List<Site> sites)
        {
            sites = new List<Site>();
            string SiteName;
            using (DirectoryEntry ent = new DirectoryEntry("IIS://localhost/W3SVC"))
            {
                foreach (DirectoryEntry entry in ent.Children)
                {
                    try
                    {
                        if (entry.SchemaClassName.ToLower() == "iiswebserver")
                        {
                            var props = entry.Properties;
                            SiteName = (string)(props["ServerComment"].Value);

                            if (!string.IsNullOrEmpty(SiteName))
                            {
                                Site site = new Site() { SiteName = SiteName };

                                var bindings = props["ServerBindings"].Value;
                                if (bindings != null)
                                {
                                    if (bindings.GetType() == typeof(string))
                                    {
                                        site.HttpBinding = parseBindingInfo(bindings as string);
                                    }
                                    else if (bindings.GetType() == typeof(object[]))
                                    {
                                        site.HttpBinding = getSingleBinding(bindings as object[]);
                                    }
                                }

                                var https_bindings = props["SecureBindings"].Value;
                                if (https_bindings != null)
                                {
                                    if (https_bindings.GetType() == typeof(string))
                                    {
                                        site.HttpsBinding = parseBindingInfo(https_bindings as string);
                                    }
                                    else if (https_bindings.GetType() == typeof(object[]))
                                    {

                                        site.HttpsBinding = getSingleBinding(https_bindings as object[]);
                                    }
                                }

                                sites.Add(site);
                            }

                        }
                    }
                    finally
                    {
                        if (entry != null)
                            entry.Dispose();
                    }
                }
            }
            return true;
        }

        #region IIS Flags

        /// <summary>
        /// Flags for the metabase Backup, Restore and DeleteBackup methods. Save-first OR
        /// force-backup equals 6.
        /// </summary>
        internal class IISFlags
        {
            internal const uint MD_BACKUP_OVERWRITE = 1;
            internal const uint MD_BACKUP_SAVE_FIRST = 2;
            internal const uint MD_BACKUP_FORCE_BACKUP = 4;
            internal const uint MD_BACKUP_NEXT_VERSION = 0xffffffff;
            internal const uint MD_BACKUP_MAX_VERSION = 9999;
            internal const uint MD_BACKUP_HIGHEST_VERSION = 0xfffffffe;
        }

        #endregion

        /// <summary>
        /// Reads AnonymousUserName from W3SVC. Any error or an empty value falls back to IUSR_ plus
        /// the machine name, e.g. IUSR_WEB01.
        /// </summary>
        public override string AnonymousWebUser
        {
            get
            {
                string user = string.Empty;
                try
                {
                    using (DirectoryEntry ent = new DirectoryEntry("IIS://localhost/W3SVC"))
                    {
                        user = ent.Properties["AnonymousUserName"].Value.ToString();
                    }

                }
                catch
                {
                }
                if (string.IsNullOrEmpty(user))
                {
                    user = "IUSR_" + Environment.MachineName;
                }
                return user;
            }
        }

        public override string AnonymousWebUserDomain
        {
            get
            {
                return string.Empty;
            }
        }


        /// <summary>
        /// Saves the metabase and backs it up under the next free version. Failures come out as
        /// exceptions from Invoke, not as false.
        /// </summary>
        public override bool CreateBackup(string backupName)
        {


            backupName = backupName.Replace(' ', '_');
            using (DirectoryEntry ent = new DirectoryEntry(ADSPath))
            {
                ent.Invoke("Backup", new object[]
                {
					// Backup name
					backupName,
                    // Let the metabase pick the next version
                        IISFlags.MD_BACKUP_NEXT_VERSION,
                    // Save the metabase first and force the backup
                        IISFlags.MD_BACKUP_SAVE_FIRST | IISFlags.MD_BACKUP_FORCE_BACKUP
                });
            }
            return true;

        }

        /// <summary>
        /// Restores the highest-numbered version of the named backup.
        /// </summary>
        public override bool RestoreBackup(string backupName)
        {


            backupName = backupName.Replace(' ', '_');
            using (DirectoryEntry ent = new DirectoryEntry(ADSPath))
            {
                ent.Invoke("Restore", new object[]
				{
					// Restore name
					backupName,
					// I'm going to go with the highest version.
					IISFlags.MD_BACKUP_HIGHEST_VERSION
				});
            }
            return true;
        }



        /// <summary>
        /// Deletes the highest-numbered version of the named backup.
        /// </summary>
        public override bool DeleteBackup(string backupName)
        {


            backupName = backupName.Replace(' ', '_');
            using (DirectoryEntry ent = new DirectoryEntry(ADSPath))
            {
                ent.Invoke("DeleteBackup", new object[]
				{
					// BackupName name
					backupName,
					// I'm going to go with the highest version.
					IISFlags.MD_BACKUP_HIGHEST_VERSION
				});
            }
            return true;
        }

    }

    public class IIS7 : IISTool
    {
        private const string APPCMD_EXE = "\\System32\\inetsrv\\appcmd.exe";
        private FileInfo _appcmd;
    
        /// <summary>
        /// Resolves appcmd.exe under %windir%\System32\inetsrv and throws if it is absent, so
        /// GetIISTool fails on such machines.
        /// </summary>
        public IIS7()
        {
            _appcmd = new FileInfo(Environment.GetEnvironmentVariable("windir") + APPCMD_EXE);
            if (!_appcmd.Exists)
                throw new Exception("appcmd.exe does not exist at: " + _appcmd.FullName);
        }

        /// <summary>
        /// Lists every site and keeps the first http binding and the first https binding of each.
        /// Other protocols are ignored, and a protocol with no binding leaves its property null.
        /// </summary>
        public override bool ListSites(out List<Site> sites)
        {
            sites = new List<Site>();

            using (ServerManager srvMan = new ServerManager())
            {
                foreach (var site in srvMan.Sites)
                {
                    Site mySite = new Site()
                    {
                        SiteName = site.Name
                    };

                    foreach (var binding in site.Bindings)
                    {
                        if (binding.Protocol == "http" && mySite.HttpBinding == null)
                        {
                            mySite.HttpBinding = parseBindingInfo(binding.BindingInformation);
                        }
                        else if(binding.Protocol == "https" && mySite.HttpsBinding == null)
                        {
                            mySite.HttpsBinding = parseBindingInfo(binding.BindingInformation);
                        }

                    }
                    
                    sites.Add(mySite);
                }
            }

            return true;
        }

        /// <summary>
        /// A fixed group name with no machine prefix.
        /// </summary>
        public override string AnonymousWebUser
        {
            get
            {
              return "IIS_IUSRS";
            }
        }

        public override string AnonymousWebUserDomain
        {
            get
            {
                return string.Empty;
            }
        }

        public override bool CreateBackup(string backupName)
        {

            return runAppCmd_Backup("add", backupName);

        }

        public override bool RestoreBackup(string backupName)
        {

            return runAppCmd_Backup("restore", backupName);
        }

        public override bool DeleteBackup(string backupName)
        {

            return runAppCmd_Backup("delete", backupName);
        }

        /// <summary>
        /// For backupName "Pre Install" and operation add, runs: add backup "Pre_Install". Double
        /// quotes are removed so the name stays a single argument. The method blocks until appcmd
        /// exits, maps exit code 0 to true, and throws if the process cannot start.
        /// </summary>
        private bool runAppCmd_Backup(string operation, string backupName)
        {
            backupName = backupName.Replace(' ', '_');
            var process = new Process();
            process.StartInfo.FileName = _appcmd.FullName;
            process.StartInfo.Arguments = operation + " backup \"" + backupName.Replace("\"", string.Empty) + "\"";
            process.StartInfo.WindowStyle = ProcessWindowStyle.Hidden;
            process.Start();
            process.WaitForExit();
            if (process.ExitCode != 0)
                return false;

            return true;
        }
    }

}
