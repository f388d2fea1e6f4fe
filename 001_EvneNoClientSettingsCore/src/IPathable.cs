namespace EvneNo.ClientSettings.Core
{
    /// <summary>
    /// Interface for Path based settings, category or category item (policy setting or task).
    /// </summary>
    public interface IPathable
    {
        /// <summary>
        /// full name of this setting (Strict.DesktopIndexing.EnableDesktopIndexing)
        /// </summary>
        string Name { get; set; }

        /// <summary>
        /// As defined in the policy, not composed.
        /// ie. MirosoftRootProgram/Storage/DesktopSearchIndexOptions
        /// </summary>
        string PathIndex { get; set; }

        /// <summary>
        /// Parent of this item.
        /// </summary>
        IPathable Parent { get; set; }

        /// <summary>
        /// Sets path index on category items.  Category will call on it's children
        ///  when setting the path on a category.
        /// </summary>
        void SetPathIndex();
    }
}
