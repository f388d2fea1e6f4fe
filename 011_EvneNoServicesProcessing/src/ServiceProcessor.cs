/*
 * Runs queued service jobs on one background thread, started by a timer tick or a direct Execute
 * call. Each tick calls EnqueueAll, which queues the job types the service config enables and then
 * calls Execute. Execute starts a lowest-priority worker when none is alive and pauses the timer.
 * The worker drains the shared jobItems list in one database transaction and turns the timer back
 * on when it finishes. Stop sets a shared signal that the worker checks between jobs, then waits
 * for the thread and aborts it if needed.
 */
using System;
using System.Threading;
using System.Timers;
using System.Collections.Generic;
using System.Linq;
using EvneNo.Server.Data;
using System.Data.SqlClient;
using EvneNo.Server.Data.ServiceJobs;
using Timer = System.Timers.Timer;
using EvneNo.Server.Data.SqlBuilder;

namespace EvneNo.Services.Processing
{
    public abstract class ServiceProcessor : IServiceProcessor
    {
        #region private fields

        /// <summary>
        /// Its interval is set in Initialize. It is disabled while the worker runs so ticks pile up
        /// no work, and the worker's finally block turns it back on.
        /// </summary>
        private Timer timer = new Timer();

        /// <summary>
        /// Set means stopped. Stop sets it, and Resume or StopCurrentTask clears it.
        /// </summary>
        private SignalEvent stopSignal = new SignalEvent();

        /// <summary>
        /// When this is null or not alive, Execute may start a new worker.
        /// </summary>
        private Thread thread;

        /// <summary>
        /// Serializes Execute and Stop, so no thread is started while a stop is running.
        /// </summary>
        protected object methodLocker = new object();
        #endregion

        #region protected abstract methods

        protected abstract String ServiceCode { get; }
        
        protected abstract IUploadConfig UploadConfig { get; }

        #endregion

        #region protected virtual methods

        /// <summary>
        /// Returns the timer interval in seconds; the default 900 becomes 900000 ms, a 15-minute
        /// tick.
        /// </summary>
        protected virtual int SetUp()
        {
            return 900;
        }

        /// <summary>
        /// global is false only for an exception thrown by one job's Process call in the worker
        /// loop; every other caller passes true.
        /// </summary>
        protected virtual void HandleException(Exception ex, bool global)
        {
            throw ex;
        }

        #endregion

        #region public properties

        public bool TimerEnabled
        {
            get { return timer.Enabled; }
            set { timer.Enabled = value; }
        }

        public bool Initialized
        {
            get;
            private set;
        }
        #endregion

        #region protected methods

        /// <summary>
        /// Runs only once. If SetUp throws, the handler is not attached and Initialized stays
        /// false, so a later call tries again.
        /// </summary>
        protected void Initialize()
        {
            if (Initialized)
                return;

            try
            {
                int interval = SetUp();

                timer.Elapsed += new ElapsedEventHandler(timer_Elapsed);
                timer.Interval = interval * 1000;
                Initialized = true;
            }
            catch (Exception ex)
            {
                HandleException(ex, true);
            }
        }

        protected virtual void OnTimer()
        {
            EnqueueAll();
        }

        protected virtual void OnStop(bool external) { }

        /// <summary>
        /// Sometimes we don't want to re-start the timer (e.g. windows service is stopped)
        /// </summary>
        protected virtual Boolean ShouldEnableTimer
        {
            get { return !IsStop; }
        }

        private void timer_Elapsed(object sender, ElapsedEventArgs e)
        {
            OnTimer();
        }
        #endregion
                
        #region IServiceProcessor Members

        /// <summary>
        /// Reads the enabled job types for ServiceCode, queues one item per set flag, then tries to
        /// start the worker.
        /// </summary>
        public void EnqueueAll()
        {
            using (DataHelper dh = new DataHelper())
            {
                EnqueueJobs(ServicesHelper.GetConfig(ServiceCode, false));
            }

            Execute();
        }

        /// <summary>
        /// Any job type not listed here returns null.
        /// </summary>
        public IJobItem CreateJobItem(JobTypes jobType)
        {
            switch (jobType)
            {
                case JobTypes.Reparse:
                case JobTypes.CacheEvaluateIndexed:
                case JobTypes.TransactionRollup:
                    return new MultipleJobItem(jobType);

                case JobTypes.ManualImportMatches:
                    return new ImportJobItem(UploadConfig);

                case JobTypes.CachePurge:
                case JobTypes.CacheExpire:
                case JobTypes.UtilitiesImport:
                case JobTypes.DataMiner:
                    return new SingleJobItem(jobType);
            }

            return null;
        }

        /// <summary>
        /// Walks every JobTypes value except None. For example, a value with CachePurge and Reparse
        /// set yields two items.
        /// </summary>
        public void EnqueueJobs(JobTypes jobTypes)
        {
            List<IJobItem> list = new List<IJobItem>();

            foreach (JobTypes type in Enum.GetValues(typeof(JobTypes)))
            {
                if (type != JobTypes.None && EnumUtility.IsFlagSet(jobTypes, type))
                    list.Add(CreateJobItem(type));
            }

            EnqueueJobs(list);
        }

        public void EnqueueJob(IJobItem job)
        {
            EnqueueJobs(new List<IJobItem> { job });
        }

        /// <summary>
        /// Items the list already Contains are skipped. The sort by JobType means the worker always
        /// takes the lowest queued type first, whatever the enqueue order.
        /// </summary>
        public void EnqueueJobs(IEnumerable<IJobItem> jobs)
        {
            lock (jobItems)
            {
                foreach (var job in jobs)
                {
                    if (!jobItems.Contains(job))
                        jobItems.Add(job);
                }

                jobItems.Sort(delegate(IJobItem item1, IJobItem item2)
                {
                    return item1.JobType.CompareTo(item2.JobType);
                });
            }
        }

        /// <summary>
        /// Starts nothing when the queue is empty, when stopped, or while a worker is alive. A live
        /// worker still picks up newly queued items, because it reads jobItems[0] again on each
        /// pass.
        /// </summary>
        public void Execute()
        {
            lock (jobItems)
            {
                if (jobItems.Count == 0)
                    return;
            }

            lock (methodLocker)
            {
                //this can happen if its still trying to start
                if (IsStop)
                    return;

                try
                {
                    if (thread == null || !thread.IsAlive)
                    {
                        if (TimerEnabled)
                            TimerEnabled = false;

                        thread = new Thread(param => ThreadExecute());
                        thread.Priority = ThreadPriority.Lowest;
                        thread.Start();
                    }
                }
                catch (Exception ex)
                {
                    HandleException(ex, true);
                }
            }
        }

        /// <summary>
        /// Commits once at the end. A deadlock while reading config returns early without
        /// committing, and the finally block still re-enables the timer, so the next tick retries.
        /// </summary>
        private void ThreadExecute()
        {
            try
            {
                GC.Collect(); //cleanup any outstanding memory

                using (DataHelper db = new DataHelper())
                {
                    db.BeginTransaction();

                    JobTypes config;

                    try
                    {
                        config = ServicesHelper.GetConfig(db, ServiceCode, true);
                    }
                    catch (SqlException ex)
                    {
                        if (SqlHelper.HasError(ex, SqlErrorCode.DeadlockVictim))
                            return;

                        throw;
                    }

                    while(true)
                    {
                        IJobItem item = null;

                        lock (jobItems)
                        {
                            if (jobItems.Count == 0)
                                break;

                            // The item is only read, not removed, so it stays queued while it runs
                            // and the Contains check in EnqueueJobs blocks a duplicate.
                            item = jobItems[0];
                        }

                        // Items whose type the reread config does not enable are removed below
                        // without running.
                        if (EnumUtility.IsFlagSet(config, item.JobType))
                        {
                            #region Execute Job

                            foreach (IServiceJob job in item.GenerateJobs())
                            {
                                // Stop is checked before each job, so the current job finishes and
                                // the rest are skipped.
                                if (IsStop)
                                    break;

                                try
                                {
                                    job.Process(this);
                                }
                                catch (Exception ex)
                                {
                                    HandleException(ex, false);
                                }
                            }

                            item.OnAfterExecute();

                            #endregion
                        }

                        // On stop the current item stays at the head of the queue, and the loop
                        // exits to the commit.
                        if (IsStop)
                            break;

                        if (item != null)
                        {
                            lock (jobItems)
                            {
                                jobItems.Remove(item);
                            }
                        }
                    }

                    db.CommitTransaction();
                }
            }
            catch (Exception ex)
            {
                HandleException(ex, true);
            }
            finally
            {
                SqlConnection.ClearAllPools();

                //clear out memory
                GC.Collect();

                if (!IsStop && ShouldEnableTimer)
                    TimerEnabled = true;

                thread = null;
            }
        }
        #endregion

        #region temp jobs

        /// <summary>
        /// Stops as an internal stop, then clears the signal so later Execute calls can run without
        /// Resume.
        /// </summary>
        protected void StopCurrentTask(int timeOut)
        {
            Stop(timeOut, false);
            stopSignal.Reset();
        }

        #endregion

        /// <summary>
        /// Shared with the worker thread, and every access locks on the list itself.
        /// </summary>
        protected List<IJobItem> jobItems = new List<IJobItem>();

        #region IServiceProcessor Members

        /// <summary>
        /// Sets the signal before anything else so a worker that is just starting sees it. The
        /// thread then gets timeOut milliseconds to finish before it is aborted and joined.
        /// </summary>
        private void Stop(int timeOut, bool external)
        {
            lock (methodLocker)
            {
                try
                {
                    //set it to start stopping, in case pool thread has not started
                    stopSignal.Set();

                    //kill the timer so we won't trigger anything new
                    TimerEnabled = false;

                    //ensure that we're not waiting to remove any jobs
                    OnStop(external);

                    if (thread != null && thread.IsAlive)
                    {
                        if (!thread.Join(timeOut))
                        {
                            thread.Abort();
                            thread.Join();
                        }
                    }
                }
                catch (Exception ex)
                {
                    HandleException(ex, true);
                }
            }
        }

        /// <summary>
        /// An external stop leaves the signal set, so Execute returns early until Resume is called.
        /// </summary>
        public void Stop(int timeOut)
        {
            Stop(timeOut, true);
        }

        public virtual void Resume()
        {
            stopSignal.Reset();
        }

        public bool IsStop
        {
            get
            {
                return stopSignal.IsSet;
            }
        }



        #endregion
    }
}
