/*
 * Keeps the values that the setup wizard pages bind to in one dictionary, keyed by the name of the
 * property that stores them. Each typed property goes through Get and Set, and the compiler
 * supplies that property's name to them. Set stores the value and then raises PropertyChanged
 * under the same name, which WPF bindings listen for. Reading a property that was never set gives
 * its type's default. InstallRules and InstallRulesPassed are the exceptions: InstallRules is a
 * collection created once, and InstallRulesPassed is computed from it on each read.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Windows.Documents;
using EvneNo.Setup.CustomUI.InstallRules;
using EvneNo.Setup.InstallUtilities.IIS;

namespace EvneNo.Setup.CustomUI
{
    /// <summary>
    /// What the wizard pages collect and show, published to the installer session before installing
    /// </summary>
    public class SessionViewModel : INotifyPropertyChanged
    {
        /// <summary>
        /// Holds only properties whose setter has run; a missing key means "never set", and Get
        /// turns that into default(T).
        /// </summary>
        private readonly Dictionary<string, object> values = new Dictionary<string, object>();

        /// <summary>
        /// Raised only from Set, with the property's own name, after the new value is already
        /// stored.
        /// </summary>
        public event PropertyChangedEventHandler PropertyChanged;

        public SessionViewModel()
        {
            // The collection is created once here and its setter is private, so a binding to it
            // keeps the same instance for the model's whole life.
            this.InstallRules = new ObservableCollection<InstallRule>();
        }

        public ObservableCollection<InstallRule> InstallRules { get; private set; }

        // true when no install rule has failed
        public bool InstallRulesPassed
        {
            // All is true on an empty sequence, so with no rules this reads true. Any result other
            // than Failed counts as passing.
            get { return this.InstallRules.All(rule => rule.Result != RuleResult.Failed); }
        }

        /// <summary>
        /// The property name is the dictionary key, so renaming a property changes its key and the
        /// name sent in PropertyChanged.
        /// </summary>
        public string InstallDirectory { get { return Get<string>(); } set { Set(value); } }

        public List<Site> Websites { get { return Get<List<Site>>(); } set { Set(value); } }
        public Site IISWebsite { get { return Get<Site>(); } set { Set(value); } }

        /// <summary>
        /// Until set, each of these flags reads false.
        /// </summary>
        public bool IsUpgrade { get { return Get<bool>(); } set { Set(value); } }
        public bool IsUpgrade151 { get { return Get<bool>(); } set { Set(value); } }
        public bool IsDatabaseUpgrade { get { return Get<bool>(); } set { Set(value); } }
        public bool IsDbCreateEnabled { get { return Get<bool>(); } set { Set(value); } }
        public bool IsDbUpgradeEnabled { get { return Get<bool>(); } set { Set(value); } }

        public string DatabaseServer { get { return Get<string>(); } set { Set(value); } }
        public string DatabaseName { get { return Get<string>(); } set { Set(value); } }
        public string CreateDatabaseName { get { return Get<string>(); } set { Set(value); } }
        public string UpgradeDatabaseName { get { return Get<string>(); } set { Set(value); } }

        public bool DatabaseAdminUseSSPI { get { return Get<bool>(); } set { Set(value); } }
        public string DatabaseAdminUser { get { return Get<string>(); } set { Set(value); } }
        public string DatabaseAdminPassword { get { return Get<string>(); } set { Set(value); } }
        public bool DatabaseApplicationUseSSPI { get { return Get<bool>(); } set { Set(value); } }
        public string DatabaseApplicationUser { get { return Get<string>(); } set { Set(value); } }
        public string DatabaseApplicationPassword { get { return Get<string>(); } set { Set(value); } }

        public string ConsoleAdminPassword { get { return Get<string>(); } set { Set(value); } }
        public string DatabaseEncryptionPassphrase { get { return Get<string>(); } set { Set(value); } }
        public bool ConsoleAdminPasswordOkay { get { return Get<bool>(); } set { Set(value); } }
        public bool DatabaseEncryptionPassphraseOkay { get { return Get<bool>(); } set { Set(value); } }
        /// <summary>
        /// Stored on its own like the other flags, not computed from the two flags above, so
        /// whatever sets those must set this one as well.
        /// </summary>
        public bool PasswordsOkay { get { return Get<bool>(); } set { Set(value); } }

        public string FinishedTitle { get { return Get<string>(); } set { Set(value); } }
        public FlowDocument FinishedDocument { get { return Get<FlowDocument>(); } set { Set(value); } }

        /// <summary>
        /// Each property only stores through its own typed setter, so the cast meets a value of the
        /// type it was stored as.
        /// </summary>
        private T Get<T>([CallerMemberName] string name = null)
        {
            object value;
            // An unset string, list or Site reads null, and an unset bool reads false.
            return this.values.TryGetValue(name, out value) ? (T)value : default(T);
        }

        private void Set(object value, [CallerMemberName] string name = null)
        {
            // The value is overwritten with no equality check, so setting the same value again
            // still raises PropertyChanged.
            this.values[name] = value;
            // With no subscribers the value is still stored; only the notice is skipped.
            if (this.PropertyChanged != null)
            {
                this.PropertyChanged(this, new PropertyChangedEventArgs(name));
            }
        }
    }
}
