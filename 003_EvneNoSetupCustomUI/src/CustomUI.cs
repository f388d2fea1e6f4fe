/*
 * Runs a WPF SetupWizard on its own STA thread and lets installer-side code drive it.
 * Initialize(session, ...) starts the wizard and blocks until the wizard either signals the
 * install start or closes. Initialize() waits only until the wizard is constructed; WaitForInstall
 * then blocks the same way. Later calls to ProcessMessage, SetSession, ShowWizard and Shutdown are
 * marshalled through the wizard's Dispatcher, so they need setupWizard already assigned.
 */
using System;
using System.Linq;
using System.Windows;
using System.Windows.Forms;
using Microsoft.Deployment.WindowsInstaller;
using System.Threading;
using System.Resources;
using EvneNo.Setup.CustomUI.Controls;
using System.Windows.Threading;
using MessageBox = System.Windows.MessageBox;
using EvneNo.Setup.InstallUtilities;


namespace EvneNo.Setup.CustomUI
{
    public class CustomUI
    {
        

        private Thread appThread;
        private System.Windows.Application app;
        private SetupWizard setupWizard;

        private ManualResetEvent uiReadyEvent;
        /// <summary>
        /// This event is handed to the SetupWizard constructor; installExitEvent is set once the
        /// wizard's message loop ends.
        /// </summary>
        private ManualResetEvent installStartEvent;
        private ManualResetEvent installExitEvent;


        private Session limitedSession;


        /// <summary>
        /// Returning false leaves the installer's own UI in charge. That happens when Full UI isn't
        /// requested or REMOVE is "All", and with a null session both checks are skipped. On
        /// success the installer's internal UI is reduced to SourceResolutionOnly, and a wizard
        /// closed before install start throws InstallCanceledException.
        /// </summary>
        public bool Initialize(Session session, string resourcePath, ref InstallUIOptions internalUILevel)
        {
            if (session != null)
            {
                limitedSession = session;

                if ((internalUILevel & InstallUIOptions.Full) != InstallUIOptions.Full)
                {
                    return false;
                }

                if (string.Equals(session["REMOVE"], "All", StringComparison.OrdinalIgnoreCase))
                {
                    return false;
                }
            }

            installStartEvent = new ManualResetEvent(false);
            installExitEvent = new ManualResetEvent(false);

            appThread = new Thread(Run);
            appThread.SetApartmentState(ApartmentState.STA);
            appThread.Start();

            // WaitAny returns the index of the signalled handle: 0 for install start and 1 for the
            // wizard exiting.
            int i = WaitHandle.WaitAny(new WaitHandle[] { installStartEvent, installExitEvent });

            if (i == 1) //UI exited
            {
                throw new InstallCanceledException();
            }
            

            internalUILevel = InstallUIOptions.SourceResolutionOnly;

            return true;
        }

        public bool Initialize() 
        {
            uiReadyEvent = new ManualResetEvent(false);
            installStartEvent = new ManualResetEvent(false);
            installExitEvent = new ManualResetEvent(false);

            appThread = new Thread(RunExternal);
            appThread.SetApartmentState(ApartmentState.STA);
            appThread.Start();

            // The 30000 ms timeout returns false if the UI thread hasn't built the wizard by then.
            return ManualResetEvent.WaitAll(new WaitHandle[] { uiReadyEvent }, 30000);
        }


        public bool WaitForInstall()
        {
            int i = WaitHandle.WaitAny(new WaitHandle[] { installStartEvent, installExitEvent });            

            if (i == 1) //UI exited
            {
                throw new InstallCanceledException();
            }

            return true;
        }


        public MessageResult ProcessMessage(InstallMessage messageType, string messageString, 
            MessageBoxButtons buttons, System.Windows.Forms.MessageBoxIcon icon, MessageBoxDefaultButton defaultButton)
        {
            // Send priority with Invoke runs the call synchronously on the UI thread. A null
            // result is turned into MessageResult.OK.
            object result = setupWizard.Dispatcher.Invoke(DispatcherPriority.Send, new Func<MessageResult>(() => setupWizard.ProcessMessage(messageType, messageString, buttons, icon, defaultButton)));
            if (result == null)
            {
                return MessageResult.OK;
            }
            return (MessageResult)result;
        }


        /// <summary>
        /// EnableExit is posted asynchronously, then Join blocks until app.Run returns on the UI
        /// thread.
        /// </summary>
        public void Shutdown()
        {
            setupWizard.Dispatcher.BeginInvoke(DispatcherPriority.Normal, new Action(() => setupWizard.EnableExit()));
            appThread.Join();
        }


        private void Run()
        {
            // The Application is created on this STA thread, so the wizard's Dispatcher belongs to
            // it.
            app = new System.Windows.Application();
            setupWizard = new SetupWizard(installStartEvent, limitedSession);
            app.Run(setupWizard);
            installExitEvent.Set();
            
        }

        private void RunExternal()
        {
            app = new System.Windows.Application();
            setupWizard = new SetupWizard(installStartEvent);
            // This signal comes before app.Run, so Initialize() can return while the message loop
            // is still starting.
            uiReadyEvent.Set();
            app.Run(setupWizard);
            installExitEvent.Set();
            
        }

        public void SetSession(Session session)
        {
            setupWizard.Dispatcher.BeginInvoke(DispatcherPriority.Normal, new Action(() => setupWizard.SetSession(session)));
        }


        public void ShowWizard()
        {
            setupWizard.Dispatcher.BeginInvoke(DispatcherPriority.Normal, new Action(() => setupWizard.ShowWizard()));
        }
    }
}
