/*
 * Stores a user's permissions as a list of entries, each with an id, a kind and a value, and
 * answers lookups on it. Code permissions are keyed by the Permission enum, and tag permissions
 * are keyed by tag id. Every lookup treats an entry whose value equals NoPermission as absent.
 * When several entries match, List.Find returns the first one.
 */
using System.Collections.Generic;

namespace EvneNo.Server.Data.Security
{
    public class PermissionInfo
    {
        public PermissionInfo(int id, PermissionType type, int value)
        {
            Id = id;
            Type = type;
            Value = value;
        }

        public int Id { get; private set; }
        public int Value { get; private set; }
        public PermissionType Type { get; private set; }

        public const int NoPermission = 0;
    }

    public class PermissionInfoList : List<PermissionInfo>
    {
        public PermissionInfo FindPermission(Permission permission)
        {
            return FindPermission((int)permission, PermissionType.Code);
        }

        public PermissionInfo FindPermission(int permission)
        {
            return FindPermission(permission, PermissionType.Tag);
        }

        public PermissionInfo FindPermission(int permission, PermissionType type)
        {
            return Find(
                p => p.Type == type && p.Id == permission && p.Value != PermissionInfo.NoPermission);
        }

        public List<PermissionInfo> GetTagsPermissions()
        {
            return FindAll(
                p =>  p.Type == PermissionType.Tag && p.Value != PermissionInfo.NoPermission);
        }

        public bool Check(Permission permission)
        {
            return (FindPermission(permission) != null);
        }

        public int GetValue(Permission permission)
        {
            PermissionInfo info = FindPermission(permission);
            if (info == null)
                return PermissionInfo.NoPermission;

            return info.Value;
        }


        public TagPermissions GetMinimalTagPermissions()
        {
            return GetMinimalTagPermissions(GetTagsPermissions(),item => (TagPermissions)item.Value);

        }

        /// <summary>
        /// Intersects the selected flags with bitwise AND. Items that select None before the first
        /// non-None item are skipped, so they do not zero the result. For selections None, A, B the
        /// result is A &amp; B, and an empty list gives None.
        /// </summary>
        public static TagPermissions GetMinimalTagPermissions<T>(IEnumerable<T> list, System.Func<T,TagPermissions> selector)
        {
            TagPermissions minimalTagPermissions = TagPermissions.None;

            var first = true;
            foreach (T item in list)
            {
                if (first)
                {
                    minimalTagPermissions = selector(item);
                    // first stays true until a non-None seed is found, so a None seed is replaced
                    // rather than ANDed in.
                    if (minimalTagPermissions != TagPermissions.None)
                        first = false;
                    continue;
                }
                minimalTagPermissions &= selector(item);
            }
            return minimalTagPermissions;
        }

        /// <summary>
        /// Looks up a tag permission by tag id, unlike Check(Permission), which returns a bool for
        /// a code permission.
        /// </summary>
        public TagPermissions Check(int permission)
        {
            PermissionInfo info = FindPermission(permission);
            if (info == null)
                return TagPermissions.None;

            return (TagPermissions)info.Value;
        }
    }
}
