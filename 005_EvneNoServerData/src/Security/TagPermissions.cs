/*
 * Defines how a permission is identified and the tag permission flags. View, Export and Unmask are
 * separate bits that combine bitwise, and the members after All only reuse their values.
 */
using System;

namespace EvneNo.Server.Data.Security
{
    public enum PermissionType
    {
        Code,
        Tag,
        /// <summary>
        /// An alias, so Tags and Tag are the same value.
        /// </summary>
        Tags = Tag,
    }

    [Flags]
    public enum TagPermissions
    {
        [PermissionDescription("None")]
        None = 0,

        [PermissionDescription("View Data")]
        View = 0x01,

        [PermissionDescription("Export Data")]
        Export = 0x02,

        [PermissionDescription("Unmasked Match Data")]
        Unmask = 0x04,

        All = 0x07,

        // Names the console uses for the same permissions
        Write = View,
        PassphraseReadPermission = View,
        MatchString = Unmask,
        ViewMasked = View,
        ExportMasked = View | Export,
        ViewFull = View | Unmask,
        ExportFull = All,
        NormalUser = View | Export,
        ThisNodeAndChildren = All,
    }
}
