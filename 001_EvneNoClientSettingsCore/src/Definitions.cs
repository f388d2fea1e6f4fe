/*
 * Loads the definitions from XML text or from a file, then fills in the paths and parents of the
 * categories and settings so they can be found by path. Path lookups follow the category names of
 * a '/'-separated path down from the top categories.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;
using System.Xml.Serialization;
using EvneNo.Serialization;

namespace EvneNo.ClientSettings.Core
{
    /// <summary>
    /// The settings definitions file: the categories and settings the policy editor offers.
    /// </summary>
    public class Definitions
    {
        private CategoryList<SettingDefinition> categories = new CategoryList<SettingDefinition>();

        /// <summary>
        /// Version of the definitions; a newer file has a greater one
        /// </summary>
        [XmlAttribute]
        public long Version { get; set; }

        [XmlElement("Category")]
        public CategoryList<SettingDefinition> Categories
        {
            get { return categories; }
            set { categories = value ?? new CategoryList<SettingDefinition>(); }
        }

        public static Definitions FromXmlString(string xml)
        {
            // Paths are not stored in the XML, so they are built right after reading.
            return GenerateIndexes(Serializer.Deserialize<Definitions>(xml));
        }

        public static Definitions FromFile(string filepath)
        {
            if (string.IsNullOrEmpty(filepath))
            {
                throw new ArgumentException("path is null or empty.", "filepath");
            }
            if (!System.IO.File.Exists(filepath))
            {
                throw new ArgumentException("path cannot be found.", "filepath");
            }
            return GenerateIndexes(Serializer.Deserialize<Definitions>(XDocument.Load(filepath)));
        }

        private static Definitions GenerateIndexes(Definitions definitions)
        {
            // A null definitions object is returned as it is.
            if (definitions != null)
            {
                foreach (Category<SettingDefinition> category in definitions.Categories)
                {
                    // Top categories keep a null Parent, so the path of each one is just its own
                    // name.
                    category.SetPathIndex();
                }
            }
            return definitions;
        }

        /// <summary>
        /// The subcategories of the category at the path; without a path, the top categories
        /// </summary>
        public IEnumerable<Category<SettingDefinition>> GetChildCategories(string path = null)
        {
            // Null means the top level. An empty string is a different case: it splits into no
            // names, finds no category and yields an empty sequence.
            if (path == null)
            {
                return categories;
            }
            Category<SettingDefinition> category = FindCategoryByPath(path);
            return category == null ? Enumerable.Empty<Category<SettingDefinition>>() : category.Categories;
        }

        public Category<SettingDefinition> FindCategoryByPath(string path)
        {
            // "A\B" and "A/B" both find subcategory B of top category A; a name that is not found
            // gives null.
            return PathHelper.FindCategory(categories, PathHelper.Split(path));
        }
    }
}
