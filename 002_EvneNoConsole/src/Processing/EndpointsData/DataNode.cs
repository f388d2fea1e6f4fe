namespace EvneNo.Console.Processing.EndpointsData
{
	/// <summary>
	/// Represents a node in the tree of endpoint info.
	/// </summary>
	public class DataNode
	{
		public DataNode(int id, string name)
		{
			ID = id;
			Name = string.IsNullOrEmpty(name) ? "[Unnamed]" : name;
		}

		public int ID { get; private set; }

		public string Name { get; private set; }
	}
}
