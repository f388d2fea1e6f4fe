namespace EvneNo.Server.Data.Processing
{
	public enum DataAssociationType
	{
		Endpoint = 0,
		Tag = 1,
	}
}
