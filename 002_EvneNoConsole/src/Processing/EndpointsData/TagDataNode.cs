using EvneNo.Server.Data.Tags;

namespace EvneNo.Console.Processing.EndpointsData
{
	/// <summary>
	/// Represents a tag node in the tree of endpoint info.
	/// </summary>
	public class TagDataNode : DataNode
	{
		public TagDataNode(int id, string name, TagType type)
			: base(id, name)
		{
			Type = type;
		}

		public TagType Type { get; private set; }

		/// <summary>
		/// The IP range or LDAP query of a dynamic tag.
		/// </summary>
		public string Query { get; set; }
	}
}
