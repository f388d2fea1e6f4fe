/*
 * Runs the server processor as a Windows service by turning Service Control Manager events into
 * calls on one ServerServiceProcessor, created in the constructor. Start, continue and resume-type
 * power events call Resume. Stop, pause, shutdown, suspend and low-battery events call Stop with
 * the configured TimeOut. Custom commands 128 to 255 are looked up in ServerServiceCommands.List
 * and either stop the processor or queue and execute a job type. Disposal releases the designer
 * components and then the processor.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.ServiceProcess;
using EvneNo.Server.Data.ServiceJobs;
using EvneNo.ServerService.Properties;

namespace EvneNo.ServerService
{
    class MainService : ServiceBase
    {
        #region Fields

        ServerServiceProcessor processor;
        private IContainer components;
       
        #endregion

        #region Ctors

        public MainService()
        {
            // TimeOut is read from settings first, so RequestAdditionalTime and the processor's
            // Stop calls both have it.
            TimeOut = Settings.Default.TimeOut;
            InitializeComponent();

            this.CanHandlePowerEvent = true;
            this.CanHandleSessionChangeEvent = false;
            this.CanPauseAndContinue = true;
            this.CanShutdown = true;
            this.CanStop = true;
            // Building the processor already runs its database check and change subscription,
            // before the service is started.
            this.processor = new ServerServiceProcessor();
        }

        #endregion

        #region Protected Methods

        protected override void OnStart(string[] args)
        {
            ResumeProcessor();
        }

        protected override void OnStop()
        {
            // Asks the Service Control Manager for TimeOut milliseconds of extra time before the
            // processor is stopped.
            RequestAdditionalTime(TimeOut);
            StopProcessor();
        }

        protected override void OnPause()
        {
            RequestAdditionalTime(TimeOut);
            StopProcessor();
        }

        protected override void OnContinue()
        {
            ResumeProcessor();
        }

        /// <summary>
        /// Every branch returns true, so each power broadcast is accepted. QuerySuspend is left
        /// alone, and the processor keeps running until the actual Suspend arrives.
        /// </summary>
        protected override bool OnPowerEvent(PowerBroadcastStatus powerStatus)
        {
            switch (powerStatus)
            {
                case PowerBroadcastStatus.BatteryLow:
                case PowerBroadcastStatus.OemEvent:
                    StopProcessor();
                    break;

                case PowerBroadcastStatus.ResumeCritical:
                case PowerBroadcastStatus.ResumeAutomatic:
                case PowerBroadcastStatus.ResumeSuspend:
                case PowerBroadcastStatus.QuerySuspendFailed:
                    ResumeProcessor();
                    break;

                case PowerBroadcastStatus.Suspend:
                    StopProcessor();
                    break;

                case PowerBroadcastStatus.QuerySuspend:
                    break;

                default:
                    break;
            }

            return true;
        }

        protected override void OnShutdown()
        {
            StopProcessor();
        }

        protected override void Dispose(bool disposing)
        {
            // Components are disposed only on explicit disposal. The processor is disposed on
            // either path and then set to null, so a second Dispose skips it.
            if (disposing && components != null)
                components.Dispose();

            if (this.processor != null)
            {
                this.processor.Dispose();
                this.processor = null;
            }

            base.Dispose(disposing);
        }

        #endregion

        #region Properties

        public Int32 TimeOut
        {
            get; set;
        }
        #endregion

        #region Private Methods

        private void InitializeComponent()
        {
            // 
            // MainService
            // 
            this.ServiceName = "EvneNo Server Service";
        }

        private void StopProcessor()
        {
            processor.Stop(TimeOut);
        }

        private void ResumeProcessor()
        {
            processor.Resume();
        }

        #endregion

        /// <summary>
        /// Only codes 128 to 255 are handled. The code is shifted down by 128 and matched against
        /// the First value of ServerServiceCommands.List, so command 130 looks up the entry with
        /// First 2. An entry whose Second is JobTypes.None stops the processor. Any other job type
        /// is queued and execution starts at once. Codes with no matching entry are ignored.
        /// </summary>
        protected override void OnCustomCommand(int command)
        {
            if (command < 128
                || command > 255)
                return; // typically, not handled

            command = command - 128;
            var action = ServerServiceCommands.List.Find(p => p.First == command);
            if (action == null)
                return;

            var jobType = action.Second;

            if (jobType == EvneNo.Server.Data.ServiceJobs.JobTypes.None)
            {
                StopProcessor();
            }
            else
            {
                processor.EnqueueJobs(jobType);
                processor.Execute();
            }
        }
    }
}
