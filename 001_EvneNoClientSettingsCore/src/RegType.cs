/*
 * Registry value kinds, numbered like the Windows registry type codes.
 */
namespace EvneNo.ClientSettings.Core
{
    /// <summary>
    /// Registry Types
    /// </summary>
    enum RegType : int
    {
        REG_SZ = 1,
        REG_EXPAND = 2,
        REG_BINARY = 3,
        REG_DWORD = 4,
        REG_MULTI_SZ = 7,
    }
}
