/*
 * Processor contract: Initialize, then Process values read and written through a named-value
 * provider.
 */
namespace EvneNo.Server.Data.Processing
{
	public interface IDataProcessor
	{
		void Initialize();
		void Process(IDataProviderForProcessor provider);
	}
}
