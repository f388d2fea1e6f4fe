/*
 * Drives scheduled and fixed background jobs on a timer and keeps the enabled service schedules
 * from the database in memory. At construction it checks the database and subscribes to change
 * notifications on the schedules table, and each notification reloads the schedules. Each timer
 * tick reloads them once the refresh period has passed, queues the fixed purge, endpoint-removal
 * and export jobs, and picks the first active schedule. It wraps that schedule's job in a
 * ScheduledJobItem and runs the queue. methodLocker guards the schedule list, and a finished
 * ScheduledJobItem writes its run times back to its schedule row.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Timers;

using EvneNo.Scheduling;
using EvneNo.Server.Data;
using EvneNo.Server.Data.ServiceJobs;
using EvneNo.Server.Data.SqlBuilder;

using EvneNo.ServerService.Properties;
using EvneNo.Services.Processing;

using Settings = EvneNo.ServerService.Properties.Settings;
using System.Data;
using System.Reflection;
using System.IO;
using System.Data.SqlClient;

namespace EvneNo.ServerService
{
    public class ServerServiceProcessor : ServiceProcessor, IDisposable
    {
        #region Fields

        /// <summary>
        /// Null until the first load and after ReleaseSchedules. Each LoadSchedules replaces it
        /// with a fresh instance.
        /// </summary>
        Schedules schedules;
        /// <summary>
        /// Set to null once subscribing fails. After that, InitializeDbConnection returns true
        /// without trying again.
        /// </summary>
        SqlDependencyHelper sqlDependencyHelper = new SqlDependencyHelper();

        /// <summary>
        /// MinValue makes the elapsed time on the first tick exceed any refresh setting, which
        /// forces an initial load.
        /// </summary>
        DateTime lastScheduleLoad = DateTime.MinValue;

        #endregion Fields

        #region Ctors

        public ServerServiceProcessor()
            : base()
        {
            InitializeDbConnection();
            Initialize();
        }

        #endregion Ctors

        #region Methods

        /// <summary>
        /// Returns false only when opening a test connection throws SqlException, so OnTimer skips
        /// work while the database is unreachable and retries on a later tick. Once the connection
        /// opens, it listens for changes to the listed schedule columns. If that fails or throws,
        /// the helper is disposed and dropped, but the method still returns true, and schedules are
        /// then refreshed only by the timer.
        /// </summary>
        protected bool InitializeDbConnection()
        {
            if (sqlDependencyHelper == null || sqlDependencyHelper.Initialized)
                return true;

            bool dependencyFailed = true;

            try
            {
                using (var helper = new DataHelper())
                {
                    try
                    {
                        helper.Connection.Open();
                    }
                    catch (SqlException)
                    {
                        return false;
                    }
                }

                sqlDependencyHelper.Start();

                if (sqlDependencyHelper.Initialized)
                {
                    sqlDependencyHelper.OnChange += new OnChangeEventHandler(OnSchedulesTableChanged);

                    sqlDependencyHelper.StartListening(DbSchema.ServiceSchedules,
                        new List<string>
                        (
                            new string [] 
                            {
                                DbSchema.ServiceSchedules.Id,
                                DbSchema.ServiceSchedules.Enabled,
                                DbSchema.ServiceSchedules.Definition,
                                DbSchema.ServiceSchedules.LastRun,
                                DbSchema.ServiceSchedules.ServiceJobId 
                            }
                        ));

                    dependencyFailed = false;
                }
            }
            catch (Exception ex)
            {
                // The exception is only reported here. dependencyFailed is still true, so the
                // helper is dropped below.
                HandleException(ex, /* global */ true);
            }

            if (dependencyFailed)
            {
                try
                {
                    sqlDependencyHelper.Dispose();
                }
                finally
                {
                    sqlDependencyHelper = null;
                }
            }

            return true;
        }

        protected override string ServiceCode
        {
            get
            {
                return ServicesHelper.ServerServiceCode;
            }
        }

        /// <summary>
        /// A relative path is resolved against the directory of the executing assembly, so Uploads
        /// with the assembly in folder D gives D\Uploads. A rooted path is returned unchanged.
        /// </summary>
        string UpdatePath(string path)
        {
            if (Path.IsPathRooted(path))
                return path;

            var directory = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
            return Path.Combine(directory, path);
        }

        protected override IUploadConfig UploadConfig
        {
            get
            {
                // A new config is built on each read, with the folder resolved by UpdatePath.
                return new ServiceUploadConfig(UpdatePath(Settings.Default.UploadFolder));
            }
        }

        protected override int SetUp()
        {
            // The timer starts disabled, and the configured interval is returned to the base
            // class.
            TimerEnabled = false;
            return Settings.Default.TimerInterval;
        }

        protected override void HandleException(Exception ex, Boolean global)
        {
            ExceptionHelper.HandleApplicationError(ex);
        }

        /// <summary>
        /// A schedule with a JobId becomes a DbJobItem; LoadSchedules sets JobId only when the job
        /// row has a definition. Other schedules get the base item for their JobType. A null item
        /// is passed back so OnTimer can disable the schedule. Any other item is wrapped so that
        /// its completion records the schedule's run times.
        /// </summary>
        protected IJobItem CreateJobItem(DateTime now, ServiceSchedule schedule)
        {
            IJobItem item;

            if (schedule.JobId != null)
                item = new DbJobItem(schedule);
            else
                item = base.CreateJobItem(schedule.JobType);

            return item == null ? null : new ScheduledJobItem(now, this, schedule, item);
        }

        protected override void OnTimer()
        {
            // The timer stays off for the whole tick so that ticks cannot overlap. The finally
            // block turns it back on according to ShouldEnableTimer.
            TimerEnabled = false;

            if (!ShouldEnableTimer)
                return;

            bool executeAfterUnlock = false;

            try
            {
                // While the database cannot be opened, the tick ends here. The timer is still
                // restored, and nothing is executed because executeAfterUnlock is still false.
                if (!InitializeDbConnection())
                    return;

                var now = DateTime.Now;

                var period = now - lastScheduleLoad;
                // Reloads when more than SchedulesRefresh seconds have passed since the last
                // successful load. With a setting of 300, a tick 301 seconds later reloads.
                if (period.TotalSeconds > Settings.Default.SchedulesRefresh)
                    LoadSchedules(/* handleTimer */false);

                ServiceSchedule schedule;

                lock (methodLocker)
                {
                    // This is set before any early return, so the finally block runs Execute for
                    // the fixed jobs even when no schedule is active.
                    executeAfterUnlock = true;

                    // the jobs queued once in ServiceJobs (purges, endpoint removals) run on the next tick
                    EnqueueJobs(JobTypes.DataPurging | JobTypes.RemoveEndpoints | JobTypes.ExportReport);

                    if (schedules == null)
                        return;

                    // Each tick handles at most one schedule: the first active one in list order.
                    schedule = schedules.GetFirstActive(now);
                    if (schedule == null)
                        return;
                }

                var newItem = CreateJobItem(now, schedule);
                if (newItem == null)
                {
                    // Only the in-memory flag is cleared. The next LoadSchedules builds new
                    // objects from rows with Enabled = 1.
                    schedule.Enabled = false; // invalid schedule, nothing to do
                    return;
                }

                // CurrentJobOnly removes only the queued items equal to the new one, and stops the
                // current task only if the item at the head of jobItems equals it. Any other
                // StopTask clears the whole queue and stops. Nothing is stopped when the queue is
                // empty.
                if (schedule.StopTask != StopTask.None)
                {
                    var shouldStop = false;

                    lock (jobItems)
                    {
                        if (jobItems.Count > 0)
                        {
                            if (schedule.StopTask == StopTask.CurrentJobOnly)
                            {
                                shouldStop = newItem.Equals(jobItems[0]);
                                jobItems.RemoveAll(item => newItem.Equals(item));
                            }
                            else
                            {
                                shouldStop = true;
                                jobItems.Clear();
                            }
                        }
                    }

                    // StopCurrentTask is called outside the jobItems lock, with the configured
                    // TimeOut.
                    if (shouldStop)
                        StopCurrentTask(Settings.Default.TimeOut);
                }

                // The new item is queued after any removals, so it takes the place of the items
                // that were dropped.
                EnqueueJob(newItem);
            }
            finally
            {
                TimerEnabled = ShouldEnableTimer;
                if (executeAfterUnlock)
                    Execute();
            }
        }

        /// <summary>
        /// Schedules are dropped only on an external stop. Resume reloads them.
        /// </summary>
        protected override void OnStop(bool external)
        {
            if (external)
                ReleaseSchedules();
        }

        private void ReleaseSchedules()
        {
            lock (methodLocker)
            {
                if (schedules != null)
                    schedules = null;
            }
        }

        /// <summary>
        /// Called by ScheduledJobItem after its job finishes. It sets the schedule's in-memory run
        /// times from the tick's start time and the current time. It then writes StartRun and
        /// LastRun to the row with that schedule id in one transaction. Failures are logged and not
        /// rethrown, so a failed write changes only the in-memory values.
        /// </summary>
        public void UpdateLastRun(DateTime startTime, ServiceSchedule schedule)
        {
            lock (methodLocker)
            {
                try
                {
                    DateTime now = DateTime.Now;
                    schedule.UpdateLastRun(startTime, now);

                    using (var helper = new DataHelper())
                    {
                        helper.BeginTransaction();

                        var sql = new SqlUpdate(DbSchema.ServiceSchedules);
                        sql.AddField(DbSchema.ServiceSchedules.StartRun, SqlHelper.GetDateFullString(schedule.StartRun.Value));
                        sql.AddField(DbSchema.ServiceSchedules.LastRun, SqlHelper.GetDateFullString(schedule.LastRun.Value));
                        sql.Where.Add(DbSchema.ServiceSchedules.Id, SqlComparisonOperator.Equals, schedule.ScheduleId);

                        helper.ExecuteNonQuery(sql);

                        helper.CommitTransaction();
                    }
                }
                catch (Exception ex)
                {
                    var logHelper = LogHelper.CreateGeneralLog();
                    logHelper.AddExceptionContext(ex);
                    logHelper.LogError("A schedule could not be updated.");
                }
            }
        }

        /// <summary>
        /// Replaces the list with every enabled schedule row joined to its job, under methodLocker
        /// so that a tick never reads a half-built list. With handleTimer the timer is paused
        /// during the load and restored afterwards. OnTimer passes false because it has already
        /// disabled the timer.
        /// </summary>
        private void LoadSchedules(Boolean handleTimer)
        {
            lock (methodLocker)
            {
                if (handleTimer)
                    TimerEnabled = false;

                try
                {
                    ReleaseSchedules();

                    if (schedules == null)
                        schedules = new Schedules();

                    using (var helper = new DataHelper())
                    {
                        helper.BeginTransaction(IsolationLevel.ReadCommitted);

                        var sql = new SqlSelect(DbSchema.ServiceSchedules);
                        sql.Joins.Add(new SqlJoin(DbSchema.ServiceJobs, DbSchema.ServiceSchedules.ServiceJobId, DbSchema.ServiceJobs.Id));
                        sql.AddField(DbSchema.ServiceSchedules.Id);
                        sql.AddField(DbSchema.ServiceSchedules.Definition);
                        sql.AddField(DbSchema.ServiceSchedules.StartRun);
                        sql.AddField(DbSchema.ServiceSchedules.LastRun);
                        sql.AddField(DbSchema.ServiceSchedules.ServiceJobId);
                        sql.AddField(DbSchema.ServiceJobs.Type);

                        // JobDefined is 1 when the joined job has a Definition. Read as column 6,
                        // it decides whether JobId is set.
                        var jobDefinedField = new SqlBoolCaseSelectField("JobDefined");
                        jobDefinedField.AddWhen(DbSchema.ServiceJobs.Definition, SqlComparisonOperator.IsNotNull);
                        sql.Fields.Add(jobDefinedField);

                        sql.Where.Add(DbSchema.ServiceSchedules.Enabled, SqlComparisonOperator.Equals, 1);

                        using (var reader = new RowReader(sql, helper))
                        {
                            while (reader.Read())
                            {
                                // Columns come back in the order they were added: 0 id, 1
                                // definition XML, 2 start run, 3 last run, 4 job id, 5 job type, 6
                                // JobDefined. Rows whose XML yields no schedule are skipped.
                                var schedule = ServiceSchedule.FromXmlString(reader.GetString(1));

                                if (schedule != null)
                                {
                                    schedule.ScheduleId = reader.GetInt(0);
                                    schedule.StartRun = reader.GetNDateTime(2);
                                    schedule.LastRun = reader.GetNDateTime(3);
                                    schedule.JobType = (JobTypes)reader.GetInt(5);
                                    schedule.JobId = reader.GetInt(6) == 1 ? reader.GetInt(4) : (int?)null;

                                    schedules.SchedulesList.Add(schedule);
                                }
                            }
                        }

                        helper.CommitTransaction();
                    }

                    // This is set only after a successful commit, so a failed load is retried on
                    // the next tick.
                    lastScheduleLoad = DateTime.Now;
                }
                catch (Exception ex)
                {
                    // On failure, any rows added before the error stay in the list.
                    var logHelper = LogHelper.CreateGeneralLog();
                    logHelper.AddExceptionContext(ex);
                    logHelper.LogError("An error ocurred during reading of schedules from the database.");
                }
                finally
                {
                    if (handleTimer)
                        TimerEnabled = ShouldEnableTimer;
                }
            }
        }

        void OnSchedulesTableChanged(object sender, SqlNotificationEventArgs e)
        {
            try
            {
                // A Subscribe notification means the subscription itself failed. It is turned into
                // an exception and reported instead of triggering a reload.
                if (e.Type == SqlNotificationType.Subscribe)
                    throw new ApplicationException(string.Format("The notification subscription failed. Info: {0}", e.Info));

                // Changes are ignored while stopped, because Resume reloads anyway.
                if (!IsStop)
                    LoadSchedules(/* handleTimer */true);
            }
            catch (Exception ex)
            {
                HandleException(ex, /* global */ true);
            }
        }

        public override void Resume()
        {
            base.Resume();
            // Reloads after the base resume, since an external stop dropped the schedules.
            LoadSchedules(/* handleTimer */true);
        }

        #endregion Methods
        #region IDisposable members

        /// <summary>
        /// Releases the notification listener and drops the schedules, so table changes no longer
        /// trigger reloads.
        /// </summary>
        public void Dispose()
        {
            if (sqlDependencyHelper != null)
                sqlDependencyHelper.Dispose();

            ReleaseSchedules();
        }

        #endregion

        #region Classes

        /// <summary>
        /// Upload location whose file path is the upload folder with the Id guid as the file name.
        /// </summary>
        private class ServiceUploadConfig : IUploadConfig
        {
            private string uploadPath;

            public ServiceUploadConfig(string uploadPath)
            {
                this.uploadPath = uploadPath;
            }

            public Guid Id
            {
                get;
                set;
            }

            public string FilePath
            {
                get
                {
                    return Path.Combine(uploadPath, Id.ToString());
                }
            }
        }
        #endregion
    }

    /// <summary>
    /// Wraps a job item so that, after it runs, the owning schedule's start and last-run times are
    /// saved. The start time is the tick time captured when the wrapper was created.
    /// </summary>
    class ScheduledJobItem : IJobItem
    {
        #region Fields

        readonly DateTime startTime;

        #endregion Fields

        #region Ctors

        public ScheduledJobItem(DateTime startTime, ServerServiceProcessor processor, ServiceSchedule schedule, IJobItem item)
        {
            this.startTime = startTime;
            this.Processor = processor;
            this.Schedule = schedule;
            this.Item = item;
        }

        #endregion Ctors

        #region Properties

        public IEnumerable<IServiceJob> GenerateJobs()
        {
            return Item.GenerateJobs();
        }

        public JobTypes JobType
        {
            get { return Item.JobType; }
        }

        public IJobItem Item
        {
            get; private set;
        }

        public ServerServiceProcessor Processor
        {
            get; private set;
        }

        public ServiceSchedule Schedule
        {
            get; private set;
        }

        #endregion Properties

        #region Methods

        /// <summary>
        /// The inner item's own completion runs first, and then the run times are recorded through
        /// the processor.
        /// </summary>
        public void OnAfterExecute()
        {
            Item.OnAfterExecute();
            Processor.UpdateLastRun(startTime, Schedule);
        }

        #endregion Methods
    }
}
