/*
 * Two-valued choice of whether a rule allows or denies something.
 */
namespace EvneNo.ClientSettings.Core
{
    public enum RuleType
    {
        Allow,
        Deny
    }
}
