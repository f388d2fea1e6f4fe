namespace EvneNo.ClientSettings.Core
{
    /// <summary>
    /// Platform is an abstraction layer.
    /// Not all platfoms are / were supported, but we have mapping for older platforms defined.
    /// </summary>
    public enum Platform : int
    {
        All = 0,
        Win = 1,
        Win32 = 2,
        Win64 = 3,
        Mac = 4,
        MacIntel = 5,
        MacPPC = 6,
    }

}
