using System;
using System.Collections.Generic;

namespace EvneNo.ClientSettings.Core
{
    /// <summary>
    /// Paths of categories and settings: names joined by '/' (a '\' is read as '/').
    /// </summary>
    internal static class PathHelper
    {
        internal const string Separator = "/";

        static readonly char[] Separators = { '/', '\\' };

        internal static string Combine(IPathable parent, string name)
        {
            return parent == null ? name : parent.PathIndex + Separator + name;
        }

        internal static string[] Split(string path)
        {
            return (path ?? string.Empty).Split(Separators, StringSplitOptions.RemoveEmptyEntries);
        }

        /// <summary>
        /// Follows the names down the categories; null when a name is missing or there are no names.
        /// </summary>
        internal static Category<T> FindCategory<T>(CategoryList<T> categories, IEnumerable<string> names) where T : SettingBase
        {
            Category<T> category = null;
            foreach (string name in names)
            {
                category = categories.FindByName(name);
                if (category == null)
                {
                    return null;
                }
                categories = category.Categories;
            }
            return category;
        }
    }
}
