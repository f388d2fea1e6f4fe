using System.Collections.Generic;
using System.Linq;
using System.Xml.Serialization;

namespace EvneNo.ClientSettings.Core
{
    /// <summary>
    /// Represents a list of categories
    /// </summary>
    public class CategoryList<T> : List<Category<T>> where T : SettingBase
    {
        /// <summary>
        /// Checks whether a Category with the specified name exists
        /// </summary>
        public bool NameExists(string name)
        {
            return this.Any(cat => cat.Name == name);
        }

        /// <summary>
        /// Finds a Category by the specified name
        /// </summary>
        public Category<T> FindByName(string name)
        {
            return this.Where(c => c.Name == name).SingleOrDefault();
        }

        /// <summary>
        /// Traverses all the settings
        /// </summary>
        public IEnumerable<T> AllSettings()
        {
         foreach (Category<T> cat in this.AllCategories())
            {
                foreach (T setting in cat.Settings)
                {
                    yield return setting;
                }
            }
        }

        /// <summary>
        /// Traverses all of the categories.
        /// Uses a breadth first algorithm.
        /// </summary>
        public IEnumerable<Category<T>> AllCategories()
        {
            Queue<Category<T>> unVisitedNodes = new Queue<Category<T>>();
            //create an empty queue - BFS
            this.Sort((x, y) => x.Name.CompareTo(y.Name));
            foreach (Category<T> category in this)
            {
                unVisitedNodes.Enqueue(category);
            }
            // process the queue until we have no more element in it
            while (unVisitedNodes.Count > 0)
            {
                // visit the element in the queue - BFS
                Category<T> cat = unVisitedNodes.Dequeue();
                cat.Categories.Sort((x, y) => x.Name.CompareTo(y.Name));
                foreach (Category<T> child in cat.Categories)
                {
                    unVisitedNodes.Enqueue(child);
                }
                yield return cat;
            }
        }
    }
}
