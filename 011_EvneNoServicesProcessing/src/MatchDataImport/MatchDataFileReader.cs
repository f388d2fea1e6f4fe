using EvneNo.Server.Data;
using EvneNo.Server.Data.Account;
using EvneNo.Server.Data.ApplicationBuilder;
using EvneNo.Server.Data.Common;
using EvneNo.Server.Data.SqlBuilder;
using Server.Common.Logging;

namespace EvneNo.Services.Processing.MatchDataImport
{
}
