/*
 * Holds a policy as XML-serializable containers of settings plus a task list, and merges several
 * policies into one XML string. Loading goes through the deserializer and then GenerateIndexes on
 * each container. MergePolicies sorts policies by Priority and pairs them. For each pair it
 * rebuilds the setting tree inside a fresh policy and copies setting values across, with the
 * smaller Priority number winning. Most lookup helpers act only on the first container and return
 * null or an empty list when there is none.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml;
using System.Xml.Linq;
using System.Xml.Serialization;
using EvneNo.Serialization;

namespace EvneNo.ClientSettings.Core
{
    /// <summary>
    /// This is the heart of the policy structure. Represents the policy as XML and does the merging.
    /// </summary>
    public class Policy : XmlSerializable
    {
        /// <summary>
        /// The version of the xml schema used to serialize the policy
        /// </summary>
        static readonly Version PolicyXmlVersion = new Version(1, 0);

        public Policy()
        {
            // Both lists start empty so that Containers and Tasks are non-null even when the XML
            // has no Container or Task elements.
            containers = new List<PolicyContainer>();
            tasks = new List<Task>();
        }

        [XmlIgnore]
        public Guid ID { get; set; }

       
        /// <summary>
        /// MergePolicies orders and pairs policies by this number. The XmlIgnore attributes on
        /// these four properties keep them out of the serialized XML.
        /// </summary>
        [XmlIgnore]
        public int Priority { get; set; }

        [XmlIgnore]
        public string Name { get; set; }

        [XmlIgnore]
        public long Version { get; set; }

        [XmlAttribute("Schema")]
        public string SchemaVersion
        {
            get
            {
                // The getter always writes "1.0"; what the setter receives is checked and never
                // stored.
                return PolicyXmlVersion.ToString();
            }
            set
            {
                // new Version throws on a null or malformed string. Only the major part is
                // compared, so "1.5" is accepted and "2.0" throws.
                Version v = new Version(value);
                if (v.Major != PolicyXmlVersion.Major)
                {
                    // only check the major version. Schema MUST be backwards compatible
                    // check the version that was serialized in the xml file to avoid breaking 
                    // on a downlevel file.
                    throw new MelvizaException("The version of the serialized policy is not supported.");
                }
            }
        }
        
        private List<PolicyContainer> containers;
        /// <summary>
        /// Containers hold the settings
        /// </summary>
        [XmlElement("Container")]
        public List<PolicyContainer> Containers
        {
          get { return containers; }
          set
          {
            // A null assignment is replaced by an empty list, keeping the getter non-null.
            containers = value ?? new List<PolicyContainer>();
          }
        }

        private List<Task> tasks;
        /// <summary>
        /// tasks
        /// </summary>
        [XmlElement("Task")]
        public List<Task> Tasks
        {
          get { return tasks; }
          set
          {
            tasks = value ?? new List<Task>();
          }
        }

        public void GenerateIndexes()
        {
            // Runs each container's own index generation; both loaders call this before returning
            // a policy.
            Containers.ForEach(c => c.GenerateIndexes());
        }

        public static Policy FromXmlString(string xml)
        {
            Policy policy = Serializer.Deserialize<Policy>(xml);
            // A null from the deserializer is passed on to the caller without indexing.
            if (policy == null)
            {
                return null;
            }
            policy.GenerateIndexes();
            return policy;
        }

        public static Policy FromFile(string filepath)
        {
            // The empty and missing path cases are rejected with ArgumentException before
            // XDocument.Load runs.
            if (string.IsNullOrEmpty(filepath))
            {
                throw new ArgumentException("path is null or empty.", "filepath");
            }
            if (!System.IO.File.Exists(filepath))
            {
                throw new ArgumentException("path cannot be found.", "filepath");
            }
            XDocument doc = XDocument.Load(filepath);
            var policy = Serializer.Deserialize<Policy>(doc);
            if (policy == null)
            {
                return null;
            }
            policy.GenerateIndexes();
            return policy;
        }
       
        /// <summary>
        /// Gets all tasks
        /// </summary>
        public IEnumerable<Task> GetAllTasks()
        {
            // This is a lazy walk over the live list, so changing Tasks while enumerating makes
            // the List enumerator throw.
            foreach (Task task in this.Tasks)
            {
                yield return task;
            }
        }

        /// <summary>
        /// Adds the given container to this policy
        /// </summary>
        public PolicyContainer AddContainer(PolicyContainer container)
        {
            // A clone is added only when no container of that type exists yet. Either way the
            // caller gets the first container of that type held by this policy, so later writes go
            // to this policy's copy and not to the argument.
            if (!Containers.Any(c => c.ContainerType == container.ContainerType))
            {
                Containers.Add(container.Clone());
            }
            return Containers.Where(c => c.ContainerType == container.ContainerType).FirstOrDefault();
        }

        /// <summary>
        /// Merges policies together
        /// </summary>
        /// <returns>xml string of policy after policies have been merged.</returns>
        public static string MergePolicies(IList<Policy> toMerge)
        {
            // An empty list yields null rather than an empty policy.
            if (toMerge.Count == 0)
            {
                return null;
            }
            Policy MergedPolicy = new Policy();

            List<Policy> policiesWithContainers = new List<Policy>();
            foreach (Policy pol in toMerge)
            {
                if (pol.Containers.Count > 0)
                {
                    policiesWithContainers.Add(pol); 
                }
                
                // Tasks from every policy are appended as they come, including policies without
                // containers, and duplicates are kept.
                MergedPolicy.Tasks.AddRange(pol.Tasks);
            }

            if (policiesWithContainers.Count > 0)
            {
                // Sorted from largest to smallest Priority number, so Last() is the policy with
                // the smallest number, and its first container type seeds the merged policy.
                List<Policy> policies = policiesWithContainers.OrderByDescending(p => p.Priority).ToList();
                MergedPolicy.Containers.Add(
                    new PolicyContainer
                    {
                        ContainerType = policies.Last().Containers.FirstOrDefault().ContainerType
                    });

                Dictionary<Policy, Policy> comparisonDic = GetComparisonDictionary(policies);
                foreach (var policyEntry in comparisonDic)
                {
                    // lowPol is whichever side of the pair has the larger Priority number; hiPol
                    // is the other one.
                    Policy lowPol = (policyEntry.Key.Priority > policyEntry.Value.Priority) ? policyEntry.Key : policyEntry.Value;
                    Policy hiPol = ReferenceEquals(lowPol, policyEntry.Key) ? policyEntry.Value : policyEntry.Key;

                    // Both calls return containers inside MergedPolicy, so the writes below never
                    // touch the input policies.
                    PolicyContainer lowPolCont = MergedPolicy.AddContainer(lowPol.Containers.First());
                    PolicyContainer hiPolCont = MergedPolicy.AddContainer(hiPol.Containers.First());

                    // Recreates each source setting by its parent's path and its name, so the
                    // merged container has the full tree before any values are copied.
                    lowPol.Containers.First().GetAllPolicySettings().ToList().ForEach(setting =>
                    {
                        lowPolCont.CreateSettingByPath(setting.Parent.PathIndex, setting.Name);
                    });

                    hiPol.Containers.First().GetAllPolicySettings().ToList().ForEach(setting =>
                    {
                        hiPolCont.CreateSettingByPath(setting.Parent.PathIndex, setting.Name);
                    });

                    if (lowPolCont.ContainerType == hiPolCont.ContainerType)
                    {
                        // Every setting now in the merged container of this type is checked,
                        // including settings added by earlier pairs.
                        PolicyContainer mergedContainer = MergedPolicy.Containers.Where(c => c.ContainerType == hiPolCont.ContainerType).SingleOrDefault();

                        foreach (PolicySetting setting in mergedContainer.GetAllPolicySettings())
                        {
                            PolicySetting lowPolSetting = lowPol.FindPolicySettingByPath(setting.PathIndex);
                            PolicySetting hiPolSetting = hiPol.FindPolicySettingByPath(setting.PathIndex);

                            // hiPol's values are used when it has the setting, and lowPol's are
                            // used only when it does not. Pairs run from larger to smaller
                            // Priority numbers. So within one container type, a later pair
                            // overwrites what an earlier pair copied, and a setting missing from
                            // both leaves its earlier values in place.
                            if (!SetSettings(setting, hiPolSetting))
                            {
                                SetSettings(setting, lowPolSetting);
                            }
                        }
                    }
                    else
                    {
                        // With different container types, each container takes values only from
                        // its own source policy.
                        lowPolCont.GetAllPolicySettings().ToList().ForEach(setting => SetSettings(setting, lowPol.FindPolicySettingByPath(setting.PathIndex)));
                        hiPolCont.GetAllPolicySettings().ToList().ForEach(setting => SetSettings(setting, hiPol.FindPolicySettingByPath(setting.PathIndex)));
                    }
                    
                }
                // Removes only the first container left with no categories, such as the None-typed
                // one from the padding policy. When there is none, Remove gets null and returns
                // false.
                MergedPolicy.Containers.Remove(MergedPolicy.Containers.Where(c => c.Categories.Count() == 0).FirstOrDefault());
            }

            return MergedPolicy.ToXmlString();
        }

        private static bool SetSettings(PolicySetting newSetting, PolicySetting originalSetting)
        {
            // Returning false lets MergePolicies fall back to the lower-ranked policy.
            if (originalSetting == null)
            {
                return false;
            }

            // Five properties are copied; the name and path of the new setting stay as created.
            newSetting.Values = originalSetting.Values;
            newSetting.SettingType = originalSetting.SettingType;
            newSetting.Platform = originalSetting.Platform;
            newSetting.RequiresRestart = originalSetting.RequiresRestart;
            newSetting.AllowMultipleValues = originalSetting.AllowMultipleValues;
            return true;
        }

        private static Dictionary<Policy, Policy> GetComparisonDictionary(List<Policy> polset)
        {
            Dictionary<Policy, Policy> comparisonDic = new Dictionary<Policy, Policy>();

            // An odd count gets a padding policy one above the current highest Priority, with a
            // single empty container of type None. Example: priorities 5, 3, 1 become 6, 5, 3, 1
            // after the re-sort, giving the pairs (6, 5) and (3, 1).
            if (polset.Count() % 2 == 1)
            {
                //this would be the max priority + 1
                polset.Add(new Policy
                {
                    Priority = polset.First().Priority + 1,
                    Containers = new List<PolicyContainer>
                    {
                        new PolicyContainer()
                        {
                            ContainerType = ContainerType.None /*make it blank*/
                        }
                    }
                });

                // The re-sort puts the padding policy first, so it pairs with the highest real
                // policy.
                polset = polset.OrderByDescending(p => p.Priority).ToList();
            }

            for (var i = 0; i < polset.Count(); i += 2)
            {
               IEnumerable<Policy> newPair = polset.Skip(i).Take(2);
               // Each consecutive pair becomes one entry: the first of the two, with the larger
               // Priority number, is the key and the second is the value.
               comparisonDic.Add(newPair.First(), newPair.Last());
            }

            return comparisonDic;
        }


        /// <summary>
        /// Removes the setting
        /// </summary>
        /// <param name="setting"></param>
        public void RemoveSetting(PolicySetting setting)
        {
            if (this.Containers.Any())
            {
                // Only the first container is searched. Nothing happens when the policy has no
                // containers.
                this.Containers.First().RemoveSetting(setting);
            }
        }

        /// <summary>
        /// Finds a setting by path
        /// </summary>
        /// <param name="path"></param>
        /// <returns>PolicySetting</returns>
        public PolicySetting FindPolicySettingByPath(string path)
        {
            if (this.Containers.Any())
            {
                // The lookup goes only to the first container; null when there are none.
                return this.Containers.First().FindPolicySettingByPath(path);
            }
            return null;
        }

        /// <summary>
        /// Finds a category
        /// </summary>
        /// <param name="path"></param>
        /// <returns>Category</returns>
        public Category<PolicySetting> FindCategoryByPath(string path, bool returnParent)
        {
            if (this.Containers.Any())
            {
                // returnParent is passed straight through to the first container's lookup.
                return this.Containers.First().FindCategoryByPath(path, returnParent);
            }
            return null;
        }

        /// <summary>
        /// Finds a category
        /// </summary>
        /// <param name="path"></param>
        /// <returns>Category</returns>
        public Category<PolicySetting> FindCategoryByPath(string path)
        {
            if (this.Containers.Any())
            {
                // Same as the overload above with returnParent false.
                return this.Containers.First().FindCategoryByPath(path, false);
            }
            return null;
        }

        /// <summary>
        /// This function retrieves the settings in a particular category or subcategory.  It will not recursively look into subcategories.
        /// </summary>
        /// <param name="pathIndex">Eg. A settings located at MicrosoftRootProgram/Storage/DesktopSearchIndexOptions, the category path is MicrosoftRootProgram/Storage</param>
        /// <returns>List of settings</returns>
        public List<PolicySetting> GetCategorySettings(string pathIndex)
        {
            if (this.Containers.Any())
            {
                // An empty list, not null, is returned when the policy has no containers.
                return this.Containers.First().GetCategorySettings(pathIndex);
            }
            return new List<PolicySetting>();
        }

        /// <summary>
        /// Create setting by path
        /// </summary>
        /// <param name="category"></param>
        public PolicySetting CreateSettingByPath(string category, string name)
        {
            if (this.Containers.Any())
            {
                // The setting is created in the first container only; null when the policy has no
                // containers.
                return this.Containers.First().CreateSettingByPath(category, name);
            }
            return null;
        }
    }
}
