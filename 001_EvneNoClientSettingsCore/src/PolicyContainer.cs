using System.Collections.Generic;
using System.Linq;
using System.Xml.Serialization;
using EvneNo.Serialization;

namespace EvneNo.ClientSettings.Core
{
    /// <summary>
    /// Holds the settings of a policy, by category, for one container type.
    /// </summary>
    public class PolicyContainer
    {
        private CategoryList<PolicySetting> categories = new CategoryList<PolicySetting>();

        [XmlAttribute]
        public ContainerType ContainerType { get; set; }

        [XmlElement("Category")]
        public CategoryList<PolicySetting> Categories
        {
            get { return categories; }
            set { categories = value ?? new CategoryList<PolicySetting>(); }
        }

        /// <summary>
        /// Sets the paths and parents of all categories and settings
        /// </summary>
        public void GenerateIndexes()
        {
            foreach (Category<PolicySetting> category in categories)
            {
                category.Parent = null;
                category.SetPathIndex();
            }
        }

        /// <summary>
        /// Deep copy of the container
        /// </summary>
        public PolicyContainer Clone()
        {
            PolicyContainer container = Serializer.Deserialize<PolicyContainer>(Serializer.Serialize(this));
            container.GenerateIndexes();
            return container;
        }

        public IEnumerable<PolicySetting> GetAllPolicySettings()
        {
            return categories.AllSettings();
        }

        /// <summary>
        /// Finds the setting at the category path with the name, creating it and its categories where missing
        /// </summary>
        public PolicySetting CreateSettingByPath(string category, string name)
        {
            CategoryList<PolicySetting> children = categories;
            Category<PolicySetting> parent = null;
            foreach (string categoryName in PathHelper.Split(category))
            {
                Category<PolicySetting> child = children.FindByName(categoryName);
                if (child == null)
                {
                    child = new Category<PolicySetting> { Name = categoryName, Parent = parent };
                    child.SetPathIndex();
                    children.Add(child);
                }
                parent = child;
                children = child.Categories;
            }
            if (parent == null)
            {
                return null;
            }

            PolicySetting setting = parent.Settings.FirstOrDefault(s => s.Name == name);
            if (setting == null)
            {
                setting = new PolicySetting { Name = name, Parent = parent };
                setting.SetPathIndex();
                parent.Settings.Add(setting);
            }
            return setting;
        }

        /// <summary>
        /// Removes the setting at the setting's path
        /// </summary>
        public void RemoveSetting(PolicySetting setting)
        {
            Category<PolicySetting> category = FindCategoryByPath(setting.PathIndex, true);
            if (category != null)
            {
                category.Settings.RemoveAll(s => s.Name == setting.Name);
            }
        }

        public PolicySetting FindPolicySettingByPath(string path)
        {
            Category<PolicySetting> category = FindCategoryByPath(path, true);
            if (category == null)
            {
                return null;
            }
            string name = PathHelper.Split(path).Last();
            return category.Settings.FirstOrDefault(s => s.Name == name);
        }

        /// <summary>
        /// Finds the category at the path; with returnParent, the category that holds the path's last item
        /// </summary>
        public Category<PolicySetting> FindCategoryByPath(string path, bool returnParent)
        {
            string[] names = PathHelper.Split(path);
            return PathHelper.FindCategory(categories, returnParent ? names.Take(names.Length - 1) : names);
        }

        /// <summary>
        /// The settings of the category at the path, not of its subcategories
        /// </summary>
        public List<PolicySetting> GetCategorySettings(string pathIndex)
        {
            Category<PolicySetting> category = FindCategoryByPath(pathIndex, false);
            return category == null ? new List<PolicySetting>() : category.Settings;
        }
    }
}
