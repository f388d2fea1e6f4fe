// Stand-in for System.ServiceProcess.ServiceBase and the Windows service control manager: Run() hosts the service in
// the calling process (so `mono Service.exe` runs the service's own Main), calls OnStart and then serves the control
// requests of ServiceController on a loopback TCP port (appSetting "ServiceControlPort", default 47811):
// one line "<service name>\t<stop|pause|continue|start|number>" per connection, answered by "OK" or an error line.
// Run returns once the service has stopped.
using System;
using System.ComponentModel;
using System.IO;
using System.Net;
using System.Net.Sockets;

namespace System.ServiceProcess
{
    public class ServiceBase : Component
    {
        public string ServiceName { get; set; }
        public bool CanHandlePowerEvent { get; set; }
        public bool CanHandleSessionChangeEvent { get; set; }
        public bool CanPauseAndContinue { get; set; }
        public bool CanShutdown { get; set; }
        public bool CanStop { get; set; }

        protected virtual void OnStart(string[] args) { }
        protected virtual void OnStop() { }
        protected virtual void OnPause() { }
        protected virtual void OnContinue() { }
        /// <summary>
        /// Run never calls OnShutdown or OnPowerEvent and never reads CanShutdown or
        /// CanHandlePowerEvent, so the service gets no shutdown or power events here.
        /// </summary>
        protected virtual void OnShutdown() { }
        protected virtual void OnCustomCommand(int command) { }

        protected virtual bool OnPowerEvent(PowerBroadcastStatus powerStatus)
        {
            return true;
        }

        // Nothing waits on a pending state here.
        public void RequestAdditionalTime(int milliseconds) { }

        public static void Run(ServiceBase service)
        {
            var listener = new TcpListener(IPAddress.Loopback, ServiceController.Port);
            listener.Start();
            try
            {
                // OnStart always gets an empty array, where Windows passes the parameters given
                // with the start request.
                service.OnStart(new string[0]);

                bool stopped = false;
                while (!stopped)
                {
                    using (var client = listener.AcceptTcpClient())
                    {
                        var stream = client.GetStream();
                        var request = (new StreamReader(stream).ReadLine() ?? string.Empty).Split('\t');
                        var reply = request.Length == 2 && request[0] == service.ServiceName
                            ? service.Control(request[1], out stopped)
                            : "No service of that name runs here.";

                        var writer = new StreamWriter(stream);
                        writer.WriteLine(reply);
                        writer.Flush();
                    }
                }
            }
            finally
            {
                listener.Stop();
            }
        }

        private string Control(string command, out bool stopped)
        {
            stopped = false;
            try
            {
                int custom;
                if (command == "stop" && CanStop)
                {
                    OnStop();
                    stopped = true;
                }
                else if (command == "pause" && CanPauseAndContinue)
                    OnPause();
                else if (command == "continue" && CanPauseAndContinue)
                    OnContinue();
                else if (int.TryParse(command, out custom))
                    OnCustomCommand(custom);
                else if (command == "start")
                    return "An instance of the service is already running.";
                else
                    return string.Format("The service does not accept the '{0}' command.", command);

                return "OK";
            }
            catch (Exception ex)
            {
                Console.Error.WriteLine(ex);
                return ex.Message.Replace(Environment.NewLine, " ");
            }
        }
    }

    public enum PowerBroadcastStatus
    {
        QuerySuspend = 0,
        QuerySuspendFailed = 2,
        Suspend = 4,
        ResumeCritical = 6,
        ResumeSuspend = 7,
        BatteryLow = 9,
        OemEvent = 11,
        ResumeAutomatic = 18
    }
}
