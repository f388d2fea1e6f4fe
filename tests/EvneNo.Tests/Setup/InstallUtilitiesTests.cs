/*
 * Checks the install helpers: RSA key pairs and their round trip through the importer's way of
 * decoding, SQL connection strings for SQL and Windows logins, IIS binding strings, and the
 * listing of IIS 7 sites. The last test changes process- and machine-wide state: a temporary
 * windir folder, the windir environment variable and a key under HKLM. It restores these in
 * finally, and it needs rights to write to HKLM.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.IO;
using System.Security.Cryptography;
using System.Text;
using EvneNo.Setup.InstallUtilities;
using EvneNo.Setup.InstallUtilities.IIS;
using Microsoft.Win32;
using Xunit;

namespace EvneNo.Tests.Setup
{
    public class InstallUtilitiesTests
    {
        [Fact]
        public void GenerateRSAKeyPair_ThePrivateKeyDecodesWhatThePublicKeyEncrypts()
        {
            string privateKey, publicKey, derivedKey;
            Assert.True(Helpers.GenerateRSAKeyPair(out privateKey, out publicKey));
            Assert.True(Helpers.GeneratePublicKeyFromPrivateKey(privateKey, out derivedKey));
            // Deriving the public key from the private one must give back the same string that
            // GenerateRSAKeyPair returned.
            Assert.Equal(publicKey, derivedKey);

            // a client encrypts with the public key blob; CryptoAPI gives the bytes little-endian
            RSACryptoServiceProvider client = new RSACryptoServiceProvider();
            // The public key is a Base64 CSP blob, while the private key decoded below is Base64
            // of UTF-8 XML, so the two are imported differently.
            client.ImportCspBlob(Convert.FromBase64String(publicKey));
            byte[] encrypted = client.Encrypt(Encoding.Unicode.GetBytes("pass phrase"), false);
            Array.Reverse(encrypted);

            // decoded as the match data importer does with its RSAPrivateKey setting
            RSACryptoServiceProvider rsa = new RSACryptoServiceProvider(1024, new CspParameters() { Flags = CspProviderFlags.UseMachineKeyStore });
            rsa.FromXmlString(Encoding.UTF8.GetString(Convert.FromBase64String(privateKey)));
            // Reversing again restores the order Encrypt produced; without this reversal, Decrypt
            // would get the bytes backwards and fail.
            Array.Reverse(encrypted);
            // Both sides pass false, which selects PKCS#1 v1.5 padding; the padding must match for
            // decryption to work.
            Assert.Equal("pass phrase", Encoding.Unicode.GetString(rsa.Decrypt(encrypted, false)));
        }

        [Fact]
        public void BuildConnectionString_UsesTheChosenLogin()
        {
            // Arguments are server, integrated-security flag, user, password and database.
            SqlConnectionStringBuilder sqlLogin = DbHelper.BuildConnectionString("dbhost", false, "evneno", "secret", "EvneNo");
            Assert.Equal("dbhost", sqlLogin.DataSource);
            Assert.Equal("EvneNo", sqlLogin.InitialCatalog);
            Assert.False(sqlLogin.IntegratedSecurity);
            Assert.Equal("evneno", sqlLogin.UserID);
            Assert.Equal("secret", sqlLogin.Password);

            SqlConnectionStringBuilder windowsLogin = DbHelper.BuildConnectionString("dbhost", true, string.Empty, string.Empty, string.Empty);
            Assert.True(windowsLogin.IntegratedSecurity);
            Assert.Equal(string.Empty, windowsLogin.UserID);
            Assert.Equal(string.Empty, windowsLogin.InitialCatalog);

            // a SQL Server login without its password gives nothing to connect with
            Assert.Equal(string.Empty, DbHelper.BuildConnectionString("dbhost", false, "evneno", string.Empty, "EvneNo").ConnectionString);
        }

        [Fact]
        public void ParseBindingInfo_SplitsAddressPortAndHostHeader()
        {
            // The string splits at colons into address, port and host header, and the port becomes
            // an unsigned number.
            Binding binding = IISTool.parseBindingInfo("*:8080:console.example");
            Assert.Equal("*", binding.IP);
            Assert.Equal(8080u, binding.Port);
            Assert.Equal("console.example", binding.Header);

            // of several IIS 6 bindings the first with a port is taken
            Assert.Equal(81u, IISTool.getSingleBinding(new object[] { "::", "*:81:", "*:82:" }).Port);
        }

        [Fact]
        public void GetIISSites_ListsTheSitesOfIIS7WithTheirBindings()
        {
            // IIS 7 as this machine's registry, windir and applicationHost.config tell of it
            string windir = Path.Combine(Path.GetTempPath(), "evneno-windir-" + Guid.NewGuid().ToString("N"));
            string config = Path.Combine(windir, "System32", "inetsrv", "config");
            Directory.CreateDirectory(config);
            File.WriteAllText(Path.Combine(config, "applicationHost.config"),
                "<configuration><system.applicationHost><sites>" +
                "<site name=\"Default Web Site\" id=\"1\"><bindings><binding protocol=\"https\" bindingInformation=\"*:443:\" />" +
                "<binding protocol=\"http\" bindingInformation=\"*:80:\" /></bindings></site>" +
                "<site name=\"Console\" id=\"2\"><bindings><binding protocol=\"http\" bindingInformation=\"*:8080:console.example\" /></bindings></site>" +
                "</sites></system.applicationHost></configuration>");
            string appcmd = windir + "\\System32\\inetsrv\\appcmd.exe";
            File.WriteAllText(appcmd, string.Empty);
            // The old value is saved so that finally can restore it; if it was unset, restoring
            // null removes the variable.
            string oldWindir = Environment.GetEnvironmentVariable("windir");
            Environment.SetEnvironmentVariable("windir", windir);
            // A MajorVersion of 7 is how this test presents the machine as running IIS 7.
            Registry.LocalMachine.CreateSubKey("Software\\Microsoft\\InetStp").SetValue("MajorVersion", 7);
            try
            {
                List<Site> sites;
                Assert.True(Helpers.GetIISSites(out sites));
                Assert.Equal(2, sites.Count);
                Assert.Equal("Default Web Site", sites[0].SiteName);
                Assert.Equal(80u, sites[0].HttpBinding.Port);
                // The https binding is listed first in the config but still lands in HttpsBinding,
                // so bindings are sorted by protocol, not by position.
                Assert.Equal(443u, sites[0].HttpsBinding.Port);
                Assert.Equal("console.example", sites[1].HttpBinding.Header);
                // Console declares no https binding, so its HttpsBinding stays null.
                Assert.Null(sites[1].HttpsBinding);
            }
            finally
            {
                // Cleanup runs even when an assertion fails, so the registry key, the environment
                // variable and the temporary folder do not leak into other tests.
                Registry.LocalMachine.DeleteSubKeyTree("Software\\Microsoft\\InetStp");
                Environment.SetEnvironmentVariable("windir", oldWindir);
                File.Delete(appcmd);
                Directory.Delete(windir, true);
            }
        }
    }
}
