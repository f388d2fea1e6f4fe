namespace EvneNo.Server.Data.Processing
{
	/// <summary>
	/// The types of the policies' associations: a policy of an endpoint (PolicyAssociations.Type),
	/// the private policy of a client task (ClientTasksAssociations.Type).
	/// </summary>
	public enum PolicyAssociationType
	{
		Endpoint = (int)DataAssociationType.Endpoint,
		Task = (int)TaskAssociationType.PrivatePolicy,
	}
}
