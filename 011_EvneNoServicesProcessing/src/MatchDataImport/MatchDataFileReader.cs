using EvneNo.Server.Data;
using EvneNo.Server.Data.SqlBuilder;

namespace EvneNo.Services.Processing.MatchDataImport
{
}
