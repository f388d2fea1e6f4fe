// Stand-in for System.ServiceProcess.ServiceController: sends the control requests to the service that
// ServiceBase.Run hosts on the loopback port (appSetting "ServiceControlPort", default 47811) and waits for its answer.
// Start() runs `mono <appSetting "ServiceControlPath">` (the service's exe, relative to this program's folder)
// when no service answers, and returns once the service has started.
using System;
using System.Configuration;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;

namespace System.ServiceProcess
{
    public class ServiceController
    {
        const int DefaultPort = 47811;
        const int StartTimeout = 30000;

        internal static int Port
        {
            get
            {
                int port;
                return int.TryParse(ConfigurationManager.AppSettings["ServiceControlPort"], out port) ? port : DefaultPort;
            }
        }

        public ServiceController(string name)
        {
            ServiceName = name;
        }

        public string ServiceName { get; private set; }

        public void Stop()
        {
            Control("stop");
        }

        public void Pause()
        {
            Control("pause");
        }

        public void Continue()
        {
            Control("continue");
        }

        public void ExecuteCommand(int command)
        {
            Control(command.ToString());
        }

        public void Start()
        {
            string reply = TrySend();
            if (reply != null)
                throw new InvalidOperationException(reply);

            var path = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ConfigurationManager.AppSettings["ServiceControlPath"] ?? string.Empty);
            if (!File.Exists(path))
                throw new InvalidOperationException(string.Format("Service '{0}' was not found (ServiceControlPath '{1}').", ServiceName, path));

            var info = new ProcessStartInfo("/bin/sh", "-c 'exec mono \"$0\" </dev/null >/dev/null 2>&1' \"" + path + "\"");
            info.UseShellExecute = false;
            info.WorkingDirectory = Path.GetDirectoryName(path);
            using (var process = Process.Start(info))
            {
                var watch = Stopwatch.StartNew();
                // Windows' Start returns as soon as the request is sent. This loop instead retries
                // every 250 ms until the service answers, and fails if the process exits or 30
                // seconds pass.
                while (TrySend() == null)
                {
                    if (process.HasExited)
                        throw new InvalidOperationException(string.Format("Service '{0}' exited with code {1}.", ServiceName, process.ExitCode));
                    if (watch.ElapsedMilliseconds > StartTimeout)
                        throw new InvalidOperationException(string.Format("Service '{0}' did not start in time.", ServiceName));

                    Thread.Sleep(250);
                }
            }
        }

        /// <summary>
        /// Stop, Pause and Continue return only after the service's OnStop, OnPause or OnContinue
        /// has run and answered, where Windows returns once the service accepts the request.
        /// </summary>
        private void Control(string command)
        {
            string reply;
            try
            {
                reply = Send(command);
            }
            catch (SocketException ex)
            {
                throw new InvalidOperationException(string.Format("Service '{0}' is not running.", ServiceName), ex);
            }

            if (reply != "OK")
                throw new InvalidOperationException(reply);
        }

        // The running service's answer to "start", or null when no service answers.
        private string TrySend()
        {
            try
            {
                return Send("start");
            }
            catch (SocketException)
            {
                return null;
            }
        }

        private string Send(string command)
        {
            using (var client = new TcpClient())
            {
                client.Connect(IPAddress.Loopback, Port);
                var stream = client.GetStream();
                var writer = new StreamWriter(stream);
                writer.WriteLine(ServiceName + "\t" + command);
                writer.Flush();

                return new StreamReader(stream).ReadLine() ?? "The service closed the connection.";
            }
        }
    }
}
