/*
 * Pairs an id with the TagPermissions flags it holds; both stay fixed after construction.
 */
namespace EvneNo.Server.Data.Security
{
	public class EndpointPermissions
	{
		public EndpointPermissions(int id, TagPermissions permissions)
		{
			Id = id;
			Permissions = permissions;
		}

		public int Id { get; private set; }
		public TagPermissions Permissions { get; private set; }
	}
}
