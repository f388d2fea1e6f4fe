namespace EvneNo.Server.Data.Processing
{
	public enum DataAssociationType
	{
		Endpoint = 0,
		Tag = 1,

		// Names the console uses for the same associations
		Group = Tag,
		TagValue = Tag,
		EndpointsCollection = Endpoint,

		// ClientTasksAssociations.Type
		Policy = (int)TaskAssociationType.Regular,
		Task = (int)TaskAssociationType.PrivatePolicy,
	}
}
