/*
 * Keeps one node of a serializable tree of categories: its name, its subcategories and its
 * settings of type T. SetPathIndex fills paths from the top down, so a parent's path must be set
 * before a child's path is built from it.
 */
using System.Collections.Generic;
using System.Xml.Serialization;

namespace EvneNo.ClientSettings.Core
{
    /// <summary>
    /// A category of settings, with its subcategories.
    /// </summary>
    public class Category<T> : IPathable where T : SettingBase
    {
        private CategoryList<T> categories = new CategoryList<T>();
        private List<T> settings = new List<T>();

        [XmlAttribute]
        public string Name { get; set; }

        [XmlIgnore]
        public string PathIndex { get; set; }

        [XmlIgnore]
        public IPathable Parent { get; set; }

        [XmlElement("Category")]
        public CategoryList<T> Categories
        {
            get { return categories; }
            // Null is replaced by an empty list, so SetPathIndex can enumerate the subcategories
            // without a null check.
            set { categories = value ?? new CategoryList<T>(); }
        }

        [XmlElement("Setting")]
        public List<T> Settings
        {
            get { return settings; }
            set { settings = value ?? new List<T>(); }
        }

        /// <summary>
        /// Sets the path of this category, then of its subcategories and settings.
        /// </summary>
        public void SetPathIndex()
        {
            PathIndex = PathHelper.Combine(Parent, Name);
            foreach (Category<T> category in categories)
            {
                // This must be set before the child's SetPathIndex, which joins this category's
                // path with the child's name: "Net" and "Proxy" give "Net/Proxy".
                category.Parent = this;
                category.SetPathIndex();
            }
            foreach (T setting in settings)
            {
                setting.Parent = this;
                setting.SetPathIndex();
            }
        }
    }
}
