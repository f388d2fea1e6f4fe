namespace EvneNo.ClientSettings.Core
{
    /// <summary>
    /// Base of the validators of a setting's values
    /// </summary>
    public abstract class Validator
    {
    }
}
