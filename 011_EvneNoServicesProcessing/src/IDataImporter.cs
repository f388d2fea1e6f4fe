using System;
using EvneNo.Server.Data;

namespace EvneNo.Services.Processing
{
    public enum DataProcessorResult
    {
        NoData,

        Empty = NoData,

        Skip,

        HasData
    }

    public interface IDataImporter
    {
        /// <summary>
        /// Occurs when [on complete].
        /// </summary>
        event OnCompleteEventHandler OnComplete;    

        /// <summary>
        /// Imports this instance.
        /// </summary>
        void Import();                      
    }

    public interface IDataProcessor<U> : IDisposable
        where U : class
    {
        /// <summary>
        /// Gets the next import data object, which can be Match, ActionAudit,or Log.
        /// </summary>
        /// <returns></returns>
        DataProcessorResult GetValues(ref U data);
    }

    public delegate void OnCompleteEventHandler(DataHelper db);
}
