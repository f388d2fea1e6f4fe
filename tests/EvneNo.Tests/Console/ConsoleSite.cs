using System;
using System.Collections.Generic;
using System.Configuration;
using System.Data.Common;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Web;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using Xunit;

namespace EvneNo.Tests.Console
{
    /// <summary>
    /// The console and the services as README's web/start.sh serves them, on the tests' database.
    /// </summary>
    public class ConsoleSite : IDisposable
    {
        private readonly int Port = int.Parse(Environment.GetEnvironmentVariable("CONSOLE_TEST_PORT") ?? "18080");
        private readonly Process server;

        /// <summary>
        /// The folder the site is laid out in (SITE): Console/web.config, Mail/.
        /// </summary>
        public readonly string Folder;

        /// <summary>
        /// Uploads and runs code as the services and the server service do, with the console's configuration (its database,
        /// keys and mail folder), in a domain kept for the run: Mono aborts in Npgsql when a domain is made after one was unloaded.
        /// </summary>
        public readonly UploadedData Data;

        public ConsoleSite()
        {
            string root = AppDomain.CurrentDomain.BaseDirectory;
            while (!File.Exists(Path.Combine(root, "run.sh")))
                root = Path.GetDirectoryName(root);

            // A database of its own beside the tests', as the console initializes it at its first request.
            var connection = new DbConnectionStringBuilder { ConnectionString = ConfigurationManager.ConnectionStrings["EvneNo"].ConnectionString };
            string database = connection["Database"] + "_site";
            Process.Start(new ProcessStartInfo("bash", "005_EvneNoServerData/Database/apply.sh " + database + " --fresh")
                { WorkingDirectory = root, UseShellExecute = false }).WaitForExit();
            string folder = Folder = Path.Combine(Path.GetTempPath(), "evneno-tests-site-" + Port);
            Directory.CreateDirectory(folder);
            // Its output goes to a file of its own, so that it holds no pipe of the test runner's.
            var start = new ProcessStartInfo("bash", string.Format("-c \"exec web/start.sh {0} > '{1}/start.log' 2>&1\"", Port, folder))
                { WorkingDirectory = root, UseShellExecute = false };
            start.EnvironmentVariables["SITE"] = folder;
            start.EnvironmentVariables["DB"] = database;
            start.EnvironmentVariables["FCGI_PORT"] = (Port + 1000).ToString();
            server = Process.Start(start);

            for (var waited = Stopwatch.StartNew(); ; System.Threading.Thread.Sleep(1000))
            {
                try
                {
                    NewClient().Get("Default.aspx");
                    break;
                }
                catch (WebException)
                {
                    if (server.HasExited || waited.Elapsed.TotalSeconds > 180)
                    {
                        Dispose();
                        throw;
                    }
                }
            }
            Data = (UploadedData)AppDomain.CreateDomain("site", null, new AppDomainSetup { ApplicationBase = AppDomain.CurrentDomain.BaseDirectory,
                ConfigurationFile = Path.Combine(folder, "Console", "web.config") }).CreateInstanceAndUnwrap(typeof(UploadedData).Assembly.FullName, typeof(UploadedData).FullName);
        }

        public ConsoleClient NewClient()
        {
            return new ConsoleClient("http://127.0.0.1:" + Port + "/");
        }

        public void Dispose()
        {
            // The script's trap stops nginx and the ASP.NET host.
            Process.Start("kill", "-TERM " + server.Id).WaitForExit();
            server.WaitForExit(30000);
        }
    }

    [CollectionDefinition("Console")]
    public class ConsoleCollection : ICollectionFixture<ConsoleSite>
    {
    }

    /// <summary>
    /// A browser session: GETs pages and sends the Coolite stand-in's AJAX requests (stubs/Coolite.Ext.Web/PROTOCOL.md).
    /// </summary>
    public class ConsoleClient
    {
        private readonly string baseUrl;
        private readonly CookieContainer cookies = new CookieContainer();

        public ConsoleClient(string baseUrl)
        {
            this.baseUrl = baseUrl;
        }

        public string Get(string path)
        {
            return Send(WebRequest.CreateHttp(baseUrl + "Console/" + path));
        }

        /// <summary>
        /// An AjaxEvent, store refresh/save or node load: the target control's UniqueID and the event, with fields
        /// as name/value pairs.
        /// </summary>
        public JObject Ajax(string path, string target, string argument, object extraParams = null, params string[] fields)
        {
            var form = new List<string> { "__EVENTTARGET", target, "__EVENTARGUMENT", argument };
            if (extraParams != null)
                form.AddRange(new[] { "extraParams", JsonConvert.SerializeObject(extraParams) });
            form.AddRange(fields);
            return Post(path, form);
        }

        public JObject AjaxMethod(string path, string method, object args)
        {
            return Post(path, new List<string> { "__EVENTTARGET", string.Empty, "__AjaxMethod", method, "args", JsonConvert.SerializeObject(args) });
        }

        /// <summary>
        /// A postback of the page's ASP.NET controls (fields as name/value pairs, __EVENTTARGET first): the page's HTML,
        /// or with an UpdatePanel's UniqueID, the panel's partial answer to the async postback its script sends.
        /// </summary>
        public string PostBack(string path, string updatePanel, params string[] fields)
        {
            var form = new List<string>(fields);
            if (updatePanel != null)
                form.AddRange(new[] { "scriptManager", updatePanel + "|" + fields[1], "__ASYNCPOST", "true" });
            return Send(CreatePost(path, form, updatePanel != null));
        }

        public ConsoleClient Login(string user, string password)
        {
            JObject answer = Ajax("Default.aspx", "login$okButton", "Click", null,
                "login$userNameTextField", user, "login$passwordTextField", password);
            Assert.True((bool)answer["success"], (string)answer["errorMessage"]);
            return this;
        }

        /// <summary>
        /// A form POST that answers a file (e.g. an AjaxEvent with IsUpload): its bytes and the name that
        /// Content-Disposition gives; an answer without one fails with its text.
        /// </summary>
        public byte[] Download(string path, out string fileName, params string[] form)
        {
            HttpWebRequest request = CreatePost(path, form);
            request.CookieContainer = cookies;
            using (var response = (HttpWebResponse)request.GetResponse())
            using (var data = new MemoryStream())
            {
                response.GetResponseStream().CopyTo(data);
                fileName = response.Headers["Content-Disposition"];
                Assert.True(fileName != null, Encoding.UTF8.GetString(data.ToArray()));
                Assert.NotEqual("application/json", response.ContentType);
                fileName = fileName.Substring(fileName.IndexOf("filename=") + 9);
                return data.ToArray();
            }
        }

        private HttpWebRequest CreatePost(string path, IList<string> form, bool asyncPostBack = false)
        {
            var body = new StringBuilder();
            for (int i = 0; i < form.Count; i += 2)
                body.Append(i == 0 ? string.Empty : "&").Append(HttpUtility.UrlEncode(form[i])).Append('=').Append(HttpUtility.UrlEncode(form[i + 1]));

            HttpWebRequest request = WebRequest.CreateHttp(baseUrl + "Console/" + path);
            request.Method = "POST";
            request.ContentType = "application/x-www-form-urlencoded";
            if (asyncPostBack)
                request.Headers["X-MicrosoftAjax"] = "Delta=true";
            byte[] data = Encoding.UTF8.GetBytes(body.ToString());
            using (Stream stream = request.GetRequestStream())
                stream.Write(data, 0, data.Length);
            return request;
        }

        private JObject Post(string path, IList<string> form)
        {
            return JObject.Parse(Send(CreatePost(path, form)));
        }

        private string Send(HttpWebRequest request)
        {
            request.CookieContainer = cookies;
            request.AllowAutoRedirect = false;
            using (var response = (HttpWebResponse)request.GetResponse())
            using (var reader = new StreamReader(response.GetResponseStream()))
                return reader.ReadToEnd();
        }
    }
}
