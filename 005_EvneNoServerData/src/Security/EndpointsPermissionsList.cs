/*
 * List of per-endpoint permissions; GetPermissions does a linear Find by endpoint id, takes the
 * first match and returns None for an absent endpoint.
 */
using System.Collections.Generic;

namespace EvneNo.Server.Data.Security
{
	public class EndpointsPermissionsList : List<EndpointPermissions>
	{
		public TagPermissions GetPermissions(int endpointId)
		{
			var endpointPermissions = Find(p => p.Id == endpointId);
			return endpointPermissions == null
			       	? TagPermissions.None
			       	: endpointPermissions.Permissions;
		}
	}
}
