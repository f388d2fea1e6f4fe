namespace EvneNo.Server.Data
{
	/// <summary>
	/// The values that the stored procedures return.
	/// </summary>
	public enum SPResult
	{
		OK = 0,
		AlreadyExists = 1,
	}
}
