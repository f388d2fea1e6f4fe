/*
 * Supports an installer with helper routines. Helpers encrypts strings with a key derived from one
 * embedded secret, RSA-protects a config file's appSettings and connectionStrings sections,
 * creates RSA keys, lists IIS sites through IISTool, and uses WMI to find domain membership and
 * the account a service should use. DbHelper builds SQL Server connection strings, checks the
 * server version, runs queries, lists local instances, and creates logins and database users.
 * Encrypt and Decrypt must derive the same key and IV, because both read the shared bytes field.
 * CreateDbUser maps a user to a login, so CreateDbLogin (or an existing login) has to come first.
 */
using System;
using System.IO;
using System.Security.Cryptography;
using System.Text;
using System.Configuration;
using System.Security.Principal;
using System.Collections;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.DirectoryServices;
using EvneNo.Setup.InstallUtilities.IIS;
using System.Management;

namespace EvneNo.Setup.InstallUtilities
{
    /// <summary>
    /// Stateless static helpers; the bytes field is the only shared data.
    /// </summary>
    public static class Helpers
    {
        /// <summary>
        /// Secret from which Encrypt and Decrypt derive both key and IV. Changing it, or its
        /// length, makes text encrypted earlier impossible to decrypt.
        /// </summary>
        internal static byte[] bytes = Encoding.ASCII.GetBytes("PLACEHOLDER_KEY_24_BYTES");

        /// <summary>
        /// Encrypts the UTF-16 bytes of InputText with RijndaelManaged defaults (CBC mode, PKCS7
        /// padding, 128-bit block) and returns Base64 that only Decrypt can reverse. A null
        /// InputText throws from GetBytes.
        /// </summary>
        public static string Encrypt(string InputText)
        {
            RijndaelManaged rijndaelManaged = new RijndaelManaged();
            byte[] plainBytes = Encoding.Unicode.GetBytes(InputText);
            // The salt is the key's length written as ASCII digits, so a 16-byte key gives the two
            // bytes '1' and '6'.
            byte[] salt = Encoding.ASCII.GetBytes(Helpers.bytes.Length.ToString());
            PasswordDeriveBytes passwordDeriveBytes = new PasswordDeriveBytes(Helpers.bytes, salt);
            // The first 32 derived bytes become a 256-bit key and the next 16 bytes the IV. Keep
            // the two GetBytes calls in this order, because PasswordDeriveBytes continues one
            // output stream between calls and Decrypt depends on the same sequence.
            ICryptoTransform transform = rijndaelManaged.CreateEncryptor(passwordDeriveBytes.GetBytes(32), passwordDeriveBytes.GetBytes(16));
            MemoryStream memoryStream = new MemoryStream();
            CryptoStream cryptoStream = new CryptoStream(memoryStream, transform, CryptoStreamMode.Write);
            cryptoStream.Write(plainBytes, 0, plainBytes.Length);
            // FlushFinalBlock writes the padded last block before ToArray reads the stream. An
            // empty input still produces one 16-byte block of padding.
            cryptoStream.FlushFinalBlock();
            byte[] cipherBytes = memoryStream.ToArray();
            memoryStream.Close();
            cryptoStream.Close();
            return Convert.ToBase64String(cipherBytes);
        }

        /// <summary>
        /// Reverses Encrypt: decodes Base64, decrypts with the same derived key and IV, and returns
        /// UTF-16 text. Text that is not Base64 throws FormatException. Ciphertext made with
        /// another key usually fails the padding check with CryptographicException.
        /// </summary>
        public static string Decrypt(string InputText)
        {
            RijndaelManaged rijndaelManaged = new RijndaelManaged();
            byte[] cipherBytes = Convert.FromBase64String(InputText);
            byte[] salt = Encoding.ASCII.GetBytes(Helpers.bytes.Length.ToString());
            PasswordDeriveBytes passwordDeriveBytes = new PasswordDeriveBytes(Helpers.bytes, salt);
            ICryptoTransform transform = rijndaelManaged.CreateDecryptor(passwordDeriveBytes.GetBytes(32), passwordDeriveBytes.GetBytes(16));
            MemoryStream stream = new MemoryStream(cipherBytes);
            CryptoStream cryptoStream = new CryptoStream(stream, transform, CryptoStreamMode.Read);
            // Padding makes the ciphertext 1 to 16 bytes longer than the plaintext, so a buffer of
            // ciphertext length is large enough. Only the first count bytes are decoded into the
            // string.
            byte[] plainBytes = new byte[cipherBytes.Length];
            int count = cryptoStream.Read(plainBytes, 0, plainBytes.Length);
            stream.Close();
            cryptoStream.Close();
            return Encoding.Unicode.GetString(plainBytes, 0, count);
        }

        /// <summary>
        /// Returns false when GetIISTool finds no version 6 or 7 (sites stays null) or when
        /// ListSites returns false. Exceptions from the tools propagate, for example the IIS7
        /// constructor's exception when appcmd.exe is missing.
        /// </summary>
        public static bool GetIISSites(out List<EvneNo.Setup.InstallUtilities.IIS.Site> sites)
        {
            sites = null;
            IISTool iis = IISTool.GetIISTool();
            if (iis == null || !iis.ListSites(out sites))
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// Opens any file as a standalone exe configuration, encrypts both sections in place with
        /// the RSA protected-configuration provider, and saves. Every exception is swallowed and
        /// reported only as false.
        /// </summary>
        public static bool EncryptConfigFile(FileInfo fiConfigfile)
        {
            try
            {
                ExeConfigurationFileMap fileMap = new ExeConfigurationFileMap();
                fileMap.ExeConfigFilename = fiConfigfile.FullName;
                Configuration config = ConfigurationManager.OpenMappedExeConfiguration(fileMap, ConfigurationUserLevel.None);
                // Both sections are protected before the single Save, so if the second
                // ProtectSection throws, the file is left unchanged.
                config.GetSection("appSettings").SectionInformation.ProtectSection("RsaProtectedConfigurationProvider");
                config.GetSection("connectionStrings").SectionInformation.ProtectSection("RsaProtectedConfigurationProvider");
                config.Save();
            }
            catch (Exception e)
            {
                e.ToString();
                return false;
            }
            return true;
        }

        /// <summary>
        /// Generates a new 1024-bit pair. The private key is returned as Base64 of its UTF-8 XML,
        /// and the public key as Base64 of a CryptoAPI public-key blob. The two formats differ, so
        /// GeneratePublicKeyFromPrivateKey is the way to get the blob back from a stored private
        /// key. On failure both outputs are empty.
        /// </summary>
        public static bool GenerateRSAKeyPair(out string privatekey, out string publickey)
        {
            privatekey = string.Empty;
            publickey = string.Empty;
            try
            {
                RSACryptoServiceProvider rsa = new RSACryptoServiceProvider(1024);
                // Export the key
                rsa.ExportParameters(false);

                // ToXmlString(true) includes the private parameters; Base64 of the XML makes it a
                // single-line text value.
                privatekey = Convert.ToBase64String(Encoding.UTF8.GetBytes(rsa.ToXmlString(true)));
                publickey = Convert.ToBase64String(rsa.ExportCspBlob(false));
            }
            catch (Exception e)
            {
                e.ToString();
                return false;
            }
            return true;
        }

        /// <summary>
        /// Decodes a private key in the format GenerateRSAKeyPair produces (Base64 of UTF-8 XML),
        /// imports it, and exports the matching public blob. For the same key the result equals the
        /// publickey returned with it. Bad Base64 or bad XML returns false and leaves publickey
        /// empty.
        /// </summary>
        public static bool GeneratePublicKeyFromPrivateKey(string rsaprivatekey, out string publickey)
        {
            publickey = string.Empty;
            try
            {
                RSACryptoServiceProvider rsa = new RSACryptoServiceProvider(1024);
                // Export the key
                rsa.ExportParameters(false);
                // Importing replaces the key the constructor set up, so the key size comes from
                // the XML and not from the 1024 passed above.
                rsa.FromXmlString(Encoding.UTF8.GetString(Convert.FromBase64String(rsaprivatekey)));
                publickey = Convert.ToBase64String(rsa.ExportCspBlob(false));
            }
            catch (Exception e)
            {
                e.ToString();
                return false;
            }
            return true;
        }

        /// <summary>
        /// Chooses the account name. On a domain-joined machine where no local SQL Server instance
        /// is found, it returns the machine account DOMAIN\MACHINE$; otherwise it returns the
        /// built-in Network Service account. For example, domain CORP and machine WEB01 give
        /// CORP\WEB01$.
        /// </summary>
        public static string GetNetworkLoginName()
        {
            string sloginname = string.Empty;

            // The && runs SQL instance enumeration only on domain members. WMI exceptions from
            // IsComputerOnDomain are not caught here.
            if (Helpers.IsComputerOnDomain() &&
                DbHelper.GetSQLInstances().Count < 1)
            {
                string DomainShortName = string.Empty;
                try
                {
                    // Try reading DomainShortName from AD
                    //
                    // Do a COM Interop to get the domain name
                    ActiveDs.ADSystemInfoClass cls = new ActiveDs.ADSystemInfoClass();
                    // ADSystemInfo gives the short (NetBIOS) domain name but can throw when the
                    // directory is unreachable. The empty catch leaves the name empty so that the
                    // WMI fallback below runs.
                    DomainShortName = cls.DomainShortName;
                }
                catch (Exception)
                {
                    // Do nothing
                }
                // Don't use else of try/catch here.
                if (string.IsNullOrEmpty(DomainShortName))
                {
                    // The fallback takes the first label of the DNS domain in upper case, e.g.
                    // sales.corp.local gives SALES. This need not match the NetBIOS name.
                    DomainShortName = Helpers.GetComputerDomainName();
                }

                sloginname = string.Format("{0}\\{1}$",
                    DomainShortName, Environment.MachineName);
            }
            else
            {
                sloginname = "NT AUTHORITY\\NETWORK SERVICE";
            }

            return sloginname;
        }
       
        /// <summary>
        /// Loads Win32_ComputerSystem for this machine and returns its partOfDomain flag. A null
        /// flag counts as not on a domain, and WMI errors propagate.
        /// </summary>
        public static bool IsComputerOnDomain()
        {
            bool fOnDomain = false;
            ManagementObject myWin32ComputerSys;
            using (myWin32ComputerSys =
                    new ManagementObject("Win32_ComputerSystem.Name='" + Environment.MachineName + "'"))
            {
                myWin32ComputerSys.Get();

                if (myWin32ComputerSys["partOfDomain"] != null)
                {
                    if ((bool)myWin32ComputerSys["partOfDomain"])
                        fOnDomain = true;
                    else
                        fOnDomain = false;
                }
            }

            return fOnDomain;
        }
 
        /// <summary>
        /// Returns the first label of the machine's domain in upper case, e.g. corp.local gives
        /// CORP and a single-label domain lab gives LAB. On a machine that is not domain-joined the
        /// result is empty, because the workgroup name WMI reports in domain is never read.
        /// </summary>
        public static string GetComputerDomainName()
        {
            string sDomain = string.Empty;

            ManagementObject myWin32ComputerSys;
            using (myWin32ComputerSys =
                    new ManagementObject("Win32_ComputerSystem.Name='" + Environment.MachineName + "'"))
            {
                myWin32ComputerSys.Get();

                if (myWin32ComputerSys["partOfDomain"] != null && (bool)myWin32ComputerSys["partOfDomain"])
                {
                    sDomain = myWin32ComputerSys["domain"].ToString();
                }
            }

            // Only the text before the first dot is kept.
            if (sDomain.Contains("."))
            {
                sDomain = sDomain.Substring(0, sDomain.IndexOf("."));
            }

            return sDomain.ToUpper();
        }
  
        /// <summary>
        /// Queries the SQL Server WMI provider for the SKUNAME and SPLEVEL properties of the
        /// MSSQL$SQLEXPRESS service. Returns true only when the edition text contains "Express
        /// Edition" and the service pack level is at least 1. A ManagementException, such as a
        /// missing namespace, returns false. Other exceptions, such as a non-numeric SPLEVEL,
        /// propagate.
        /// </summary>
        public static bool IsExpressInstalled()
        {
            bool SKUNAME = false; bool SPLEVEL = false;
            try
            {
                ManagementObjectSearcher Searcher = new ManagementObjectSearcher(
                    "root\\Microsoft\\SqlServer\\ComputerManagement",
                    "select * from SqlServiceAdvancedProperty where SQLServiceType = 1 " +
                        "and ServiceName = 'MSSQL$SQLEXPRESS' and (PropertyName = 'SKUNAME' or PropertyName = 'SPLEVEL')");

                // Get() runs the query here and again in the foreach, so WMI is queried twice.
                if (Searcher.Get().Count == 0)
                    return false;

                foreach (ManagementObject QueryObj in Searcher.Get())
                {
                    if (QueryObj["ServiceName"].ToString().Equals("MSSQL$SQLEXPRESS"))
                    {
                        switch (QueryObj["PropertyName"].ToString())
                        {
                            case "SKUNAME":
                                SKUNAME = QueryObj["PropertyStrValue"].ToString().Contains("Express Edition");
                                break;

                            case "SPLEVEL":
                                // A level of 0 fails this test and a level of 2 passes.
                                SPLEVEL = (int.Parse(QueryObj["PropertyNumValue"].ToString()) >= 1);
                                break;

                            default:
                                break;
                        }
                    }
                }

                if (SKUNAME && SPLEVEL)
                {
                    return true;
                }

                return false;
            }
            catch (ManagementException err)
            {
                Console.WriteLine("Error: " + err.ErrorCode + ", " + err.Message);
                return false;
            }
        }

        /// <summary>
        /// Replaces each $key$ in inputstr with the value's ToString(), one key at a time in the
        /// Hashtable's unordered enumeration. For example, NAME=db1 turns "use $NAME$" into "use
        /// db1". Later keys see earlier replacements, so a value that contains another $token$ may
        /// or may not be expanded. A non-string key or a null value throws inside the loop, and the
        /// text replaced up to that point is returned.
        /// </summary>
        public static string ReplaceTokens(Hashtable tokenHash, string inputstr)
        {
            StringBuilder outstr = new StringBuilder(inputstr);

            try
            {
                foreach (string token in tokenHash.Keys)
                {
                    outstr.Replace("$" + token + "$", tokenHash[token].ToString());
                }
            }
            catch (Exception ex)
            {
                ex.ToString();
            }

            return outstr.ToString();
        }

        /// <summary>
        /// Replaces every $token$ with value. A null value deletes the matches, a null token
        /// matches the literal $$, and a null inputstr yields an empty string.
        /// </summary>
        public static string ReplaceTokens(string token, string value, string inputstr)
        {
            StringBuilder outstr = new StringBuilder(inputstr);

            try
            {
                outstr.Replace("$" + token + "$", value);
            }
            catch (Exception ex)
            {
                ex.ToString();
            }

            return outstr.ToString();
        }
       
    }

    /// <summary>
    /// SQL Helper routines
    /// </summary>
    public class DbHelper
    {
        /// <summary>
        /// Build Connection String for SQL Server
        /// </summary>
        /// <param name="dbHost">DataSource - Server name</param>
        /// <param name="useTrusted">true/false</param>
        /// <param name="dbUsername">Username</param>
        /// <param name="dbPassword">Password</param>
        /// <returns>SqlConnectionStringBuilder object</returns>
        public static SqlConnectionStringBuilder BuildConnectionString(string dbHost, bool useTrusted,
                                                                        string dbUsername, string dbPassword, string DatabaseName)
        {
            // An empty builder is returned instead of an exception when dbHost is empty, or when
            // SQL authentication is requested without both a user name and a password. Callers
            // must check for an empty DataSource.
            SqlConnectionStringBuilder result = new SqlConnectionStringBuilder();
            try
            {
                if (dbHost == string.Empty)
                {
                    return result;
                }

                if (useTrusted == false)
                {
                    if (dbUsername == string.Empty || dbPassword == string.Empty)
                    {
                        return result;
                    }
                }

                result.DataSource = dbHost;
                // Without InitialCatalog the connection opens in the login's default database.
                if (!string.IsNullOrEmpty(DatabaseName))
                    result.InitialCatalog = DatabaseName;
                // Integrated security and user ID/password are exclusive here, so a trusted
                // connection ignores any credentials passed in.
                if (useTrusted)
                {
                    result.IntegratedSecurity = true;
                }
                else
                {
                    result.UserID = dbUsername;
                    result.Password = dbPassword;
                }

            }
            catch (Exception)
            {
                throw;
            }

            return result;
        }

        /// <summary>
        /// Check SQL Server version for supportability
        /// </summary>
        /// <param name="connstring">SqlConnectionStringBuilder object</param>
        /// <returns>true/false</returns>
        public static bool CheckSQLServerVersion(SqlConnectionStringBuilder connstring)
        {
            bool result = false;

            string msg = "Unable to determine SQL Server version";
            string sresult;
            // When DbFetchScalar hits a SqlException, it puts the error message in sresult, so the
            // exception thrown below carries that message.
            bool bresult = DbFetchScalar("select SERVERPROPERTY('productversion')", connstring, out sresult);
            if (!bresult || string.IsNullOrEmpty(sresult))
            {
                if (!string.IsNullOrEmpty(sresult))
                {
                    msg = msg + ": " + sresult;
                }
                throw new Exception(msg);
            }

            // The major version is the text before the first dot, e.g. "10.50.1600.1" gives 10,
            // which passes the >= 9 test. A string with no dot makes IndexOf return -1 and
            // Substring throw.
            string sMajorVersion = sresult.Substring(0, sresult.IndexOf('.'));
            int majorVersion;
            if (int.TryParse(sMajorVersion, out majorVersion))
            {
                if (majorVersion >= 9) //SQL Server 2005 or greater.
                {
                    result = true;
                }
            }
            return result;
        }

        /// <summary>
        /// Execute SQL and get resultant records
        /// </summary>
        /// <param name="sqlQuery">string</param>
        /// <param name="connString">SqlConnectionStringBuilder object</param>
        /// <param name="result">out List string objects</param>
        /// <param name="error">out string : fault reason</param>
        /// <returns>true/false</returns>
        public static bool DbFetch(string sqlQuery, SqlConnectionStringBuilder connString,
                                                                    out List<string> result, out string error)
        {
            // Adds the first column of each row as a string. Any exception, including GetString on
            // a NULL or non-string column, sets result to null (not an empty list), puts the
            // message in error, and returns false.
            bool retval = false;
            error = string.Empty;
            result = new List<string>();
            try
            {
                using (SqlConnection conn = new SqlConnection(connString.ToString()))
                {
                    using (SqlCommand cmd = new SqlCommand(sqlQuery, conn))
                    {
                        conn.Open();
                        using (SqlDataReader reader = cmd.ExecuteReader())
                        {
                            while (reader.Read())
                            {
                                result.Add(reader.GetString(0));
                            }
                        }
                        retval = true;
                    }
                }
            }
            catch (Exception ex)
            {
                error = ex.Message;
                retval = false;
                result = null;
            }
            return retval;

        }

        /// <summary>
        /// Exectue SQL Sript and get scalar value
        /// </summary>
        /// <param name="script">SQL Script</param>
        /// <param name="connString">SqlConnectionStringBuilder object</param>
        /// <param name="result">Out parameter - String</param>
        /// <returns>true/false</returns>
        public static bool DbFetchScalar(string script,SqlConnectionStringBuilder connString, out string result)
        {
            // Only SqlException is caught, and then result holds the error message instead of a
            // value, so callers must check the return first. A query that returns no rows gives a
            // null scalar, and its ToString throws. A DBNull value becomes an empty string.
            // Connection-string errors are not caught.
            bool retval = false;
            using (SqlConnection conn = new SqlConnection(connString.ToString()))
            {
                using (SqlCommand sql = new SqlCommand(script, conn))
                {
                    try
                    {
                        conn.Open();
                        result = sql.ExecuteScalar().ToString();
                        retval = true;
                    }
                    catch (SqlException ex)
                    {
                        retval = false;
                        result = ex.Message;
                    }
                }
            }
            return retval;
        }

        /// <summary>
        /// Ensure SQL Server Express Instance is Installed. 
        /// Requires minimum of SP1.
        /// </summary>
        /// <returns>true|false</returns>
        public static bool IsExpressInstalled()
        {
            // Uses the same query and rules as Helpers.IsExpressInstalled: "Express Edition" in
            // SKUNAME and an SPLEVEL of at least 1.
            bool SKUNAME = false; bool SPLEVEL = false;
            try
            {
                ManagementObjectSearcher Searcher = new ManagementObjectSearcher(
                    "root\\Microsoft\\SqlServer\\ComputerManagement",
                    "select * from SqlServiceAdvancedProperty where SQLServiceType = 1 " +
                        "and ServiceName = 'MSSQL$SQLEXPRESS' and (PropertyName = 'SKUNAME' or PropertyName = 'SPLEVEL')");

                if (Searcher.Get().Count == 0)
                    return false;

                foreach (ManagementObject QueryObj in Searcher.Get())
                {
                    if (QueryObj["ServiceName"].ToString().Equals("MSSQL$SQLEXPRESS"))
                    {
                        switch (QueryObj["PropertyName"].ToString())
                        {
                            case "SKUNAME":
                                SKUNAME = QueryObj["PropertyStrValue"].ToString().Contains("Express Edition");
                                break;

                            case "SPLEVEL":
                                SPLEVEL = (int.Parse(QueryObj["PropertyNumValue"].ToString()) >= 1);
                                break;

                            default:
                                break;
                        }
                    }
                }

                if (SKUNAME && SPLEVEL)
                {
                    return true;
                }

                return false;
            }
            catch (ManagementException err)
            {
                Console.WriteLine("Error: " + err.ErrorCode + ", " + err.Message);
                return false;
            }
        }

        /// <summary>
        /// Get list of SQL Server instances installed on machine
        /// </summary>
        /// <returns>List of instances</returns>
        public static List<string> GetSQLInstances()
        {
            // Builds local data-source names as .\ followed by the instance name, e.g.
            // .\SQLEXPRESS. If the ComputerManagement namespace fails, ComputerManagement10 is
            // tried. If both fail, the list is empty, which GetNetworkLoginName treats as no local
            // SQL Server.
            var instances = new List<string>();
            bool fEnumerationFail = false;
            // Get all SQL Server Instances
            try
            {
                ManagementObjectSearcher srchr = new ManagementObjectSearcher(
                    "root\\Microsoft\\SqlServer\\ComputerManagement",
                    "SELECT * FROM ServerSettings");

                foreach (ManagementObject obj in
                                            srchr.Get())
                {
                    // For default instance, Instance Name Property is MSSQLSERVER.
                    // Use .\MSSQLSERVER for connection
                    instances.Add(".\\" + obj["InstanceName"].ToString());
                }
            }
            catch
            {
                // The flag is also set when a failure happens partway through the loop. Instances
                // already added stay in the list, and the second namespace's results are appended
                // after them.
                fEnumerationFail = true;
            }

            if (fEnumerationFail)
            {
                // Handle 64-bit SQL 2008 Servers
                try
                {
                    ManagementObjectSearcher srchr = new ManagementObjectSearcher(
                         "root\\Microsoft\\SqlServer\\ComputerManagement10",
                         "SELECT * FROM ServerSettings");
                    foreach (ManagementObject obj in
                                            srchr.Get())
                    {
                        // For default instance, Instance Name Property is MSSQLSERVER.
                        // Use .\MSSQLSERVER for connection
                        instances.Add(".\\" + obj["InstanceName"].ToString());
                    }
                }
                catch
                {
                }
            }

            return instances;
        }

        /// <summary>
        /// Create Windows Authentication based SQL Server Login
        /// </summary>
        /// <param name="identity">Name of Windows account</param>
        /// <param name="masterDbConString">SqlConnectionStringBuilder object</param>
        /// <param name="reason">Out parameter - Fault Reason</param>
        /// <returns>true | false</returns>
        public static bool CreateDbLogin(string identity, SqlConnectionStringBuilder masterDbConString, out string reason)
        {
            // Creates a Windows-authenticated login in master unless syslogins already has that
            // name. The name is used twice. It is the @LoginName parameter in the existence test,
            // and it is spliced into the bracketed CREATE LOGIN identifier through ReplaceTokens,
            // because a T-SQL identifier cannot be a parameter. Running this twice is harmless:
            // the second run skips creation. SQL and other errors return false with the message in
            // reason.
            bool result = false;
            reason = string.Empty;

            try
            {
                string query = "USE [master]\r\n" +
                            "if not exists (select loginname from master.dbo.syslogins where loginname = @LoginName)\r\n" +
                            "CREATE LOGIN [$LOGIN_NAME$] FROM WINDOWS WITH DEFAULT_DATABASE=[master]";

                // Doubling ']' keeps the name inside the brackets, e.g. a]b becomes [a]]b]. A null
                // identity is treated as empty.
                query = Helpers.ReplaceTokens("LOGIN_NAME", (identity ?? string.Empty).Replace("]", "]]"), query);
                using (SqlConnection conn = new SqlConnection(masterDbConString.ToString()))
                {
                    using (SqlCommand sql = new SqlCommand(query, conn))
                    {
                        // The parameter gets the unescaped name because it is compared as data
                        // with loginname.
                        sql.Parameters.AddWithValue("@LoginName", identity ?? string.Empty);
                        try
                        {
                            conn.Open();
                            sql.ExecuteNonQuery();
                            result = true;
                        }
                        catch (SqlException sqlEx)
                        {
                            reason = sqlEx.Message;
                            result = false;
                            return result;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                reason = ex.Message;
                result = false;
            }

            return result;
        }

        /// <summary>
        /// Create DB Login for the identified Windows account on target database
        /// </summary>
        /// <param name="login">Windows Account Name</param>
        /// <param name="appDbConString">SqlConnectionStringBuilder object</param>
        /// <param name="reason">Out Parameter - Fault Reason</param>
        /// <returns>true | false</returns>
        public static bool CreateDbUser(string login, SqlConnectionStringBuilder appDbConString, out string reason)
        {
            // In the database named by InitialCatalog, creates a user named after the login with
            // the dbo default schema if the user is missing. The role calls then add it to
            // db_datareader and db_owner, and they run even when the user already existed. CREATE
            // USER ... FOR LOGIN fails unless the login exists. Only SqlException is caught.
            bool result = false;
            reason = string.Empty;

            string query = "use [" + appDbConString.InitialCatalog.Replace("]", "]]") + "]\r\n" +
                            "if not exists (SELECT * FROM sys.database_principals WHERE name = @LoginName)\r\n" + 
                                "CREATE USER [$LOGIN_NAME$] FOR LOGIN [$LOGIN_NAME$] WITH DEFAULT_SCHEMA=[dbo]\r\n" + 
                            "EXEC sp_addrolemember N'db_datareader', @LoginName\r\n" +
                            "EXEC sp_addrolemember N'db_datareader', @LoginName\r\n" +
                            "EXEC sp_addrolemember N'db_owner', @LoginName";

            // Both $LOGIN_NAME$ placeholders are replaced, because ReplaceTokens replaces every
            // occurrence.
            query = Helpers.ReplaceTokens("LOGIN_NAME", (login ?? string.Empty).Replace("]", "]]"), query);
            using (SqlConnection conn = new SqlConnection(appDbConString.ToString()))
            {
                using (SqlCommand sql = new SqlCommand(query, conn))
                {
                    sql.Parameters.AddWithValue("@LoginName", login ?? string.Empty);
                    try
                    {
                        conn.Open();
                        // The whole script runs as one batch without a transaction. If a later
                        // statement fails, statements that already ran may stay in effect while
                        // false is returned.
                        sql.ExecuteNonQuery();
                        result = true;
                    }
                    catch (SqlException sqlEx)
                    {
                        reason = sqlEx.Message;
                        result = false;
                    }
                }
            }
            return result;
        }
    }
}
