/*
 * TagState is None or Modified, and TagType names four kinds whose aliases reuse them, so Ldap
 * equals LdapQuery.
 */
namespace EvneNo.Server.Data.Tags
{
    public enum TagState
    {
        None,
        Modified,
    }

    public enum TagType
    {
        Simple,
        IPRange,
        LdapQuery,
        Auto,
        Ldap = LdapQuery,
        Default = Simple,
        Regular = Simple,
        ActiveDirectory = Auto,
    }
}
