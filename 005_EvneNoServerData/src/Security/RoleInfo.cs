/*
 * Holds a role's name and id. IsAdmin asks MembershipHelper about the name on every access.
 */
using System;

namespace EvneNo.Server.Data.Security
{
    public class RoleInfo
    {
        public RoleInfo(string name, Guid id)
        {
            Name = name;
            Id = id;
        }

        public string Name { get; private set; }
        public Guid Id { get; private set; }

        public bool IsAdmin
        {
            get { return MembershipHelper.IsAdministratorRole(Name); }
        }
    }
}
