/*
 * Names the two upload kinds: match data and log data.
 */
namespace EvneNo.Services.Processing
{
    public enum UploadType
    {
        MatchData,

        LogData
    }
}
