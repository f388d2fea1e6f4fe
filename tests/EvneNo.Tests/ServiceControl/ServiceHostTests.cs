using System;
using System.Collections.Generic;
using System.ServiceProcess;
using System.Threading;
using Xunit;

namespace EvneNo.Tests.ServiceControl
{
    public class ServiceHostTests
    {
        private class TestService : ServiceBase
        {
            public readonly List<string> Calls = new List<string>();
            public readonly ManualResetEvent Started = new ManualResetEvent(false);

            public TestService()
            {
                ServiceName = "EvneNo Test Service";
                CanPauseAndContinue = true;
                CanStop = true;
            }

            protected override void OnStart(string[] args) { Calls.Add("start"); Started.Set(); }
            protected override void OnStop() { Calls.Add("stop"); }
            protected override void OnPause() { Calls.Add("pause"); }
            protected override void OnContinue() { Calls.Add("continue"); }
            protected override void OnCustomCommand(int command) { Calls.Add("command " + command); }
        }

        [Fact]
        public void ControllerCommandsReachTheHostedService()
        {
            var service = new TestService();
            Exception error = null;
            var host = new Thread(() =>
            {
                try { ServiceBase.Run(service); }
                catch (Exception ex) { error = ex; service.Started.Set(); } // e.g. the port is taken
            });
            host.Start();
            Assert.True(service.Started.WaitOne(10000));
            Assert.Null(error);

            var controller = new ServiceController("EvneNo Test Service");
            controller.ExecuteCommand(128 + 2);
            controller.Pause();
            controller.Continue();
            controller.Stop();

            Assert.True(host.Join(10000));
            Assert.Equal(new[] { "start", "command 130", "pause", "continue", "stop" }, service.Calls);
        }
    }
}
