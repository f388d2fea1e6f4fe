/*
 * Named read-write value access, by string key, that a processor works on.
 */
namespace EvneNo.Server.Data.Processing
{
	public interface IDataProviderForProcessor
	{
		object this[string name] { get; set; }
	}
}
