/*
 * Drives a generic import: the subclass's Initialize builds a data processor, then Import pulls
 * records from it one at a time and hands each one to the subclass's Insert, committing in
 * batches. CurrentDb and CurrentProcessor are set only while Import runs. Initialize, Insert,
 * BeforeComplete, OnComplete handlers and the EnsureUser/EnsureEndpoint helpers therefore depend
 * on being called from inside it. A transaction opened before Initialize covers its setup work and
 * is committed before any record is read.
 */
using System;
using EvneNo.Server.Data;
using EvneNo.Server.Data.Processing;
using EvneNo.Server.Data.ServiceJobs;
using EvneNo.Server.Data.Matches;

namespace EvneNo.Services.Processing
{
	internal abstract class DataImporter<T, U> : IDataImporter
		where T : IDataProcessor<U>
		where U : class, new()
	{
		public DataImporter(
			IServiceProcessor processor,
			Guid? endpointGuid)
		{
			ServiceProcessor = processor;
			EndpointGuid = endpointGuid;
		}

		public event OnCompleteEventHandler OnComplete;
		protected T CurrentProcessor { get; private set; }
		protected Guid? EndpointGuid { get; private set; }
		internal DataHelper CurrentDb { get; private set; }
		protected IServiceProcessor ServiceProcessor { get; private set; }
		
		protected virtual void BeforeComplete()
		{
		}

		protected abstract T Initialize();
		protected abstract bool Insert(U data);

        private const string SpEnsureUser = "Import_EnsureUser";
        private const string SpEnsureEndpoint = "Import_EnsureEndpoint";

        public void Import()
		{
			var counter = 0;
			try
			{
				using (var dh = new DataHelper())
				{
					CurrentDb = dh;
					CurrentDb.BeginTransaction();
					using (var processor = Initialize())
					{
						CurrentProcessor = processor;
						CurrentDb.CommitTransaction();
						while (true)
						{
							// A null transaction means the last batch was committed, so a new one
							// is opened. A stop request is checked only here, which makes stopping
							// take effect at batch boundaries.
							if (CurrentDb.Transaction == null)
							{
								CurrentDb.BeginTransaction();
								if (ServiceProcessor.IsStop)
                                    break;
							}
							var data = new U();
							var result = CurrentProcessor.GetValues(ref data);
							if (result == DataProcessorResult.Empty)
								break;
							// Skip means nothing usable was read, and it does not count toward the
							// batch; Empty has already ended the loop above.
							switch (result)
							{
								case DataProcessorResult.Skip: continue;
								case DataProcessorResult.HasData: break;
								default: throw new ApplicationException("The processing result value is invalid.");
							}							
							if (Insert(data))
							{
								counter++;
								// Only rows that Insert accepts are counted. With 12,000 accepted
								// rows, commits happen at 5,000 and 10,000, and the last 2,000 are
								// committed after the loop.
								if (counter >= 5000)
								{
									CurrentDb.CommitTransaction();
									counter = 0;
								}
							}
						}
						BeforeComplete();
						// BeforeComplete runs whenever the loop ends, but OnComplete is not raised
						// for a stopped import.
						if (!ServiceProcessor.IsStop && OnComplete != null)
							OnComplete(CurrentDb);
						if (CurrentDb.Transaction != null)
							CurrentDb.CommitTransaction();
					}
				}
			}
			catch (Exception ex)
			{
				CurrentDb.RollbackTransaction();
				throw new DataProcessingException("Failed to import data.", ex);
			}
			finally
			{
				// Cleared so that the helpers cannot reach a disposed connection or processor
				// after Import returns.
				CurrentProcessor = default(T);
				CurrentDb = null;
			}
		}
		protected int EnsureUser(string name)
        {
            return CurrentDb.ExecuteStoredProcedureIntScalar(SpEnsureUser, new object[] { name });
        }

        protected Pair<int, LocationType> EnsureEndpoint(string name, string clientVersion, string platform, bool useGuid)
        {
            using (var reader = new RowReader(SpEnsureEndpoint, System.Data.CommandBehavior.SingleRow, CurrentDb,
                new object[] { name, useGuid ? EndpointGuid : null,
                    clientVersion, platform }))
            {
                // The procedure must return one row holding the endpoint id and the location type;
                // getting no row is treated as an error.
                if (!reader.Read())
                    throw new DataProcessingException("The endpoint could not be ensured.");
                return new Pair<int, LocationType>(reader.GetInt(0), (LocationType)reader.GetInt(1));
            }
        }

	}
}
