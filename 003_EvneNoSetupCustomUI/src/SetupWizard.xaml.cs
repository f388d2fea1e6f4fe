using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;
using System.Text.RegularExpressions;
using System.Threading;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using EvneNo.Setup.CustomUI.Controls;
using Microsoft.Deployment.WindowsInstaller;
using EvneNo.Setup.CustomUI.InstallRules;
using EvneNo.Setup.InstallUtilities.IIS;
using EvneNo.Setup.InstallUtilities;

namespace EvneNo.Setup.CustomUI
{
    /// <summary>
    /// Interaction logic for SetupWizard.xaml
    /// </summary>
    public partial class SetupWizard : Window
    {
        private ManualResetEvent installStartEvent;
        private InstallProgressCounter progressCounter;
        private bool canceled = false;
        bool IsInstalling { get; set; }

        // publicly accessible members
        public Session limitedSession;
        public bool PublishedProductInformation;
        public bool RemovedBackupFiles;
        public bool showedFinish;

        public SetupWizard()
        {
            InitializeComponent();
            this.progressCounter = new InstallProgressCounter(0.5);
            this.IsInstalling = false;

        }

        public SetupWizard(ManualResetEvent installStartEvent, Session session) : this()
        {
            this.installStartEvent = installStartEvent;
            this.SetSession(session);
        }
        public SetupWizard(ManualResetEvent installStartEvent) : this()
        {
            this.installStartEvent = installStartEvent;
            this.licenseAgreement.LoadLicense();
        }


        public void ShowWizard()
        {
            this.IsEnabled = true;
            return;
        }

        public void SetSession(Session session)
        {
            this.limitedSession = session;

            // setup default install directory
            string installDirectory = String.Format(@"{0}\EvneNo Console", Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles));
            ((SessionViewModel)this.pageDestinationFolder.DataContext).InstallDirectory = installDirectory;

            // websites can only be listed when IIS is installed
            if (IISTool.IsIISInstalled()) {
                List<EvneNo.Setup.InstallUtilities.IIS.Site> sites = null;
                EvneNo.Setup.InstallUtilities.Helpers.GetIISSites(out sites);
                ((SessionViewModel)this.pageRuleRunner.DataContext).Websites = sites;
            }
            LoadInstallRules();

            // for pages that need to know when they are shown
            this.pageLicenseAgreement.PageShow += new RoutedEventHandler(this.pageLicenseAgreement_PageShow);
            this.pageDatabaseSelection.PageClose += new RoutedEventHandler(this.pageDatabaseSelection_PageClose);
            this.pageIISWebsite.PageShow += new RoutedEventHandler(this.pageIISWebsite_PageShow);
            this.pageRuleRunner.PageShow += new RoutedEventHandler(this.pageRuleRunner_PageShow);
            this.pageProgress.PageShow += new RoutedEventHandler(this.pageProgress_PageShow);
            this.pageApplicationPasswords.PageShow += new RoutedEventHandler(this.pageApplicationPasswords_PageShow);
        }

        #region pages that need to know when they're shown

        private void pageLicenseAgreement_PageShow(object sender, RoutedEventArgs e)
        {
            SessionViewModel vm = (SessionViewModel)this.pageLicenseAgreement.DataContext;

            // pull upgrade information from session
            if (!String.IsNullOrEmpty(this.limitedSession["UPGRADE_151"]))
            {
                // 1.5.1
                vm.IsUpgrade151 = true;
                vm.IsUpgrade = true;
                vm.IsDatabaseUpgrade = true;
                vm.IsDbCreateEnabled = true;
                vm.IsDbUpgradeEnabled = true;

                // set default to upgrade 1.5.1
                this.DatabaseSelection.rbUpgradeDatabase.IsCheckedReal = true;

            }
            else if (!String.IsNullOrEmpty(this.limitedSession["UPGRADEPREVIOUSVERSION"]))
            {
                vm.IsUpgrade151 = false;
                vm.IsUpgrade = true;
                vm.IsDatabaseUpgrade = true;
                vm.IsDbCreateEnabled = false;
                vm.IsDbUpgradeEnabled = true;

                // set default to upgrade 2.0
                this.DatabaseSelection.rbCreateDatabase.IsCheckedReal = false;

            }
            else
            {
                // new install

                vm.IsUpgrade151 = false;
                vm.IsUpgrade = false;
                vm.IsDatabaseUpgrade = false;
                vm.IsDbCreateEnabled = true;
                vm.IsDbUpgradeEnabled = false;

                // set default to create
                this.DatabaseSelection.rbCreateDatabase.IsCheckedReal = true;
            }

            if (vm.IsUpgrade)
            {
                // MSIEXEC was given a valid 2.0 connection string
                SqlConnectionStringBuilder deCSSB = new SqlConnectionStringBuilder(this.limitedSession["DATABASEAPPLICATIONCONNECTIONSTRING"]);

                // database server
                vm.DatabaseServer = deCSSB.DataSource;

                // database names
                vm.DatabaseName = deCSSB.InitialCatalog;
                vm.CreateDatabaseName = vm.DatabaseName;
                vm.UpgradeDatabaseName = vm.DatabaseName;

                // application login information
                vm.DatabaseAdminUseSSPI = deCSSB.IntegratedSecurity;
                vm.DatabaseApplicationPassword = deCSSB.Password;
                vm.DatabaseApplicationUser = deCSSB.UserID;
                vm.DatabaseApplicationUseSSPI = deCSSB.IntegratedSecurity;

                // console admin password
                vm.ConsoleAdminPassword = this.limitedSession["CONSOLEADMINPASSWORD"];

                // database encryption passphrase
                vm.DatabaseEncryptionPassphrase = this.limitedSession["DATABASEENCRYPTIONPASSPHRASE"];
                // mark as validated
                vm.ConsoleAdminPasswordOkay = true;
                vm.DatabaseEncryptionPassphraseOkay = true;
                vm.PasswordsOkay = true;

                // for the 1.5.1 upgrade, don't do these steps since they aren't relevant
                if (!vm.IsUpgrade151)
                {
                    vm.InstallDirectory = this.limitedSession["INSTALLLOCATION"];
                }

            }
            else
            {
                LoadRSAKeys();
            }
            
        }

        private void pageDatabaseSelection_PageClose(object sender, RoutedEventArgs e)
        {
            // update database name based on selection
            SessionViewModel vm = (SessionViewModel)this.pageDatabaseSelection.DataContext;
            if (vm.IsDatabaseUpgrade)
                vm.DatabaseName = vm.UpgradeDatabaseName;
            else
                vm.DatabaseName = vm.CreateDatabaseName;
        }

        private void pageIISWebsite_PageShow(object sender, RoutedEventArgs e)
        {
            SessionViewModel vm = (SessionViewModel)this.pageIISWebsite.DataContext;
            if (vm.IsUpgrade)
                this.pageIISWebsite.NextStepSize = 3;
        }

        private void pageApplicationPasswords_PageShow(object sender, RoutedEventArgs e)
        {
            this.applicationPasswords.SetupPasswords();
        }

        private void pageProgress_PageShow(object sender, RoutedEventArgs e)
        {
            // we're going to start installing
            PublishPropertiesToSession();
            this.IsInstalling = true;
            installStartEvent.Set();
        }

        private void pageRuleRunner_PageShow(object sender, RoutedEventArgs e)
        {
            SessionViewModel vm = (SessionViewModel)this.pageRuleRunner.DataContext;
            if (vm.IsUpgrade)
                this.pageRuleRunner.PreviousStepSize = 3;

            this.ruleRunner.RunRules();
        }

        #endregion

        #region functions to maintain

        private void LoadInstallRules()
        {
            // add install rules to the viewmodel
            SessionViewModel vm = (SessionViewModel)this.pageRuleRunner.DataContext;
            vm.InstallRules.Add(new OperatingSystemRule(vm));
            vm.InstallRules.Add(new IISVersionRule(vm));
            vm.InstallRules.Add(new IISMetabaseRule(vm));
            vm.InstallRules.Add(new IISWebsiteBindingRule(vm));
            vm.InstallRules.Add(new DatabaseLoginAuthRule(vm));
            vm.InstallRules.Add(new AdminConnectionTestRule(vm));
            vm.InstallRules.Add(new ApplicationConnectionTestRule(vm));
            vm.InstallRules.Add(new DatabaseAlreadyExists(vm));
            vm.InstallRules.Add(new WarnOnUpgradeRule(vm));

        }

        private void LoadRSAKeys()
        {
            string privateKey, publicKey;
            if (!Helpers.GenerateRSAKeyPair(out privateKey, out publicKey))
            {
                limitedSession.Log("Failed to generate RSA key.");
            }

            this.SetProperty("RSAKEY_PUBLIC", publicKey);
            this.SetProperty("RSAKEY_PRIVATE", privateKey);
        }

        public void SetProperty(string propertyName, object value)
        {
            limitedSession[propertyName] = Convert.ToString(value);
        }

        // publish global session options to msi
        public void PublishPropertiesToSession()
        {
            SessionViewModel vm = (SessionViewModel)this.pageRuleRunner.DataContext;

            this.SetProperty("INSTALLLOCATION", vm.InstallDirectory);
            this.SetProperty("DATABASESERVER", vm.DatabaseServer);
            this.SetProperty("DATABASEADMINUSER", vm.DatabaseAdminUser);
            this.SetProperty("DATABASEADMINPASSWORD", vm.DatabaseAdminPassword);
            this.SetProperty("DATABASEADMINUSESSPI", vm.DatabaseAdminUseSSPI);
            this.SetProperty("DATABASENAME", vm.DatabaseName);

            // what are the database connection strings
            this.SetProperty("DATABASEADMINCONNECTIONSTRING", DbHelper.BuildConnectionString(vm.DatabaseServer, vm.DatabaseAdminUseSSPI, vm.DatabaseAdminUser, vm.DatabaseAdminPassword, String.Empty).ToString());
            this.SetProperty("DATABASEAPPLICATIONCONNECTIONSTRING", DbHelper.BuildConnectionString(vm.DatabaseServer, vm.DatabaseApplicationUseSSPI, vm.DatabaseApplicationUser, vm.DatabaseApplicationPassword, vm.DatabaseName).ToString());
            this.SetProperty("ISDATABASEUPGRADE", vm.IsDatabaseUpgrade);
            this.SetProperty("DATABASEENCRYPTIONPASSPHRASE", vm.DatabaseEncryptionPassphrase);

            if (String.IsNullOrEmpty(this.limitedSession["CONSOLEADMINUSERNAME"]))
            {
                this.SetProperty("CONSOLEADMINUSERNAME", "admin");
            }
            this.SetProperty("CONSOLEADMINPASSWORD", vm.ConsoleAdminPassword);

            this.SetProperty("WEBUSER", IISTool.GetIISTool().AnonymousWebUser);
            this.SetProperty("WEBDOMAIN", IISTool.GetIISTool().AnonymousWebUserDomain);

            this.SetProperty("WEBSITE_NAME", vm.IISWebsite.SiteName);
            if (vm.IISWebsite.HttpBinding != null)
            {
                this.SetProperty("WEBSITE_HTTP_IP", vm.IISWebsite.HttpBinding.IP);
                this.SetProperty("WEBSITE_HTTP_PORT", vm.IISWebsite.HttpBinding.Port);
                this.SetProperty("WEBSITE_HTTP_HEADER", vm.IISWebsite.HttpBinding.Header);
            }

            if (vm.IISWebsite.HttpsBinding != null)
            {
                this.SetProperty("WEBSITE_HTTPS_IP", vm.IISWebsite.HttpsBinding.IP);
                this.SetProperty("WEBSITE_HTTPS_PORT", vm.IISWebsite.HttpsBinding.Port);
                this.SetProperty("WEBSITE_HTTPS_HEADER", vm.IISWebsite.HttpsBinding.Header);
            }

            // ok, this is a special case.  We can't run in elevated context to get the 
            // network logon since that would be the local system and not the user.  So
            // we'll get it here and pass it as a the login to create.
            if (vm.DatabaseApplicationUseSSPI)
            {
                this.SetProperty("FINALDBLOGIN", Helpers.GetNetworkLoginName());
            }

            AddFeatures();
            RemoveFeatures();
        }

        private void AddFeatures()
        {
            List<String> addFeatures = new List<string>();
            
            addFeatures.Add("Feature_WebApps");
            addFeatures.Add("Feature_IIS6");

            // *** Remember to update the RemoveFeatures function when you add features here! ***
            addFeatures.Add("Feature_CreateDatabaseWinAuth");
            addFeatures.Add("Feature_CreateDatabaseSqlAuth");
            addFeatures.Add("Feature_UPGRADEDB_WINAUTH");
            addFeatures.Add("Feature_UPGRADEDB_151_WINAUTH");
            addFeatures.Add("Feature_UPGRADEDB_201_WINAUTH");
            addFeatures.Add("Feature_UPGRADEDB_SQLAUTH");
            addFeatures.Add("Feature_UPGRADEDB_151_SQLAUTH");
            addFeatures.Add("Feature_UPGRADEDB_201_SQLAUTH");

            // join features
            String addLocalString = string.Empty;
            foreach (String featureName in addFeatures.Distinct())
            {
                addLocalString += featureName + ",";
            }
            addLocalString = addLocalString.TrimEnd(',');
            this.SetProperty("ADDLOCAL", addLocalString);
        }

        private void RemoveFeatures()
        {
            SessionViewModel vm = (SessionViewModel)this.pageRuleRunner.DataContext;
            List<String> removeFeatures = new List<string>();

            // *** These are features and must be propertly updated if new features are added

            /* New install or upgrade? */
            if (vm.IsDatabaseUpgrade)
            {
                // don't do the create
                removeFeatures.Add("Feature_CreateDatabaseWinAuth");
                removeFeatures.Add("Feature_CreateDatabaseSqlAuth");
            }
            else
            {
                // don't do the upgrade
                removeFeatures.Add("Feature_UPGRADEDB_WINAUTH");
                removeFeatures.Add("Feature_UPGRADEDB_SQLAUTH");
            }

            /* User acccount or windows integrated login? */
            if (vm.DatabaseAdminUseSSPI)
            {
                // don't set up user acounts
                removeFeatures.Add("Feature_CreateDatabaseSqlAuth");
                removeFeatures.Add("Feature_UPGRADEDB_SQLAUTH");
            }
            else
            {
                removeFeatures.Add("Feature_CreateDatabaseWinAuth");
                removeFeatures.Add("Feature_UPGRADEDB_WINAUTH");
            }

            /* 1.5.1 or 2.0.1 upgrade? */
            if (vm.IsUpgrade151)
            {
                removeFeatures.Add("Feature_UPGRADEDB_201_WINAUTH");
                removeFeatures.Add("Feature_UPGRADEDB_201_SQLAUTH");
            }
            else
            {
                removeFeatures.Add("Feature_UPGRADEDB_151_WINAUTH");
                removeFeatures.Add("Feature_UPGRADEDB_151_SQLAUTH");
            }

            /* Were is required to skip database tasks */
            if (!String.IsNullOrEmpty(this.limitedSession["NODB"]))
            {
                removeFeatures.Add("Feature_CreateDatabaseWinAuth");
                removeFeatures.Add("Feature_CreateDatabaseSqlAuth");
                removeFeatures.Add("Feature_UPGRADEDB_WINAUTH");
                removeFeatures.Add("Feature_UPGRADEDB_SQLAUTH");
            }

            // build the list
            String removalString = string.Empty;
            foreach (String featureName in removeFeatures.Distinct())
            {
                removalString += featureName + ",";
            }
            removalString = removalString.TrimEnd(',');
            this.SetProperty("REMOVE", removalString);
        }

        private string ParseActionStartMessage(String message)
        {
            // The message appears to be nicely formated so we'll just grab the last item
            int lastPeriodIndex = message.LastIndexOf(".");
            if (lastPeriodIndex < 0)
                return string.Empty;
            lastPeriodIndex++;
            return message.Substring(lastPeriodIndex).Replace(":", string.Empty).Trim();
        }

        #endregion

        #region InstallUISequence Methods

        /// <summary>
        /// This is what will be called by this Installer UI instance for each message
        /// </summary>
        /// <param name="messageType">This identifies what type of message it is</param>
        /// <param name="messageString">Your message to be displayed</param>
        /// <param name="buttons">This parameter is needed for modal messages.  You can ignore this for non-modals</param>
        /// <param name="icon">You can also ignore this one, as WIX takes care of the core functionality.</param>
        /// <param name="defaultButton">The default button is this case is set to none.  Again, you can ignore this.</param>
        /// <returns></returns>
        public MessageResult ProcessMessage(InstallMessage messageType, string messageString, System.Windows.Forms.MessageBoxButtons buttons, System.Windows.Forms.MessageBoxIcon icon, System.Windows.Forms.MessageBoxDefaultButton defaultButton)
        {
            MessageResult rc = MessageResult.OK;   // default - allow processing to continue
            try
            {
                // Process the Message
                switch (messageType)
                {
                    case InstallMessage.CommonData: // display which buttons are active
                        // You only get this on the first action.  (i.e. Calling MsiSetInternalUI() 2x will not produce this.
                        // However it isn't guarenteed to always happen (especially with the delayed loading scenario
                        string[] buttonData = _ParseCommonData(messageString);
                        if (buttonData != null && buttonData[0] != null)
                        {
                            switch (buttonData[0][0])
                            {
                                case '0':   // back button does not exist
                                    break;
                                case '1':   // back button exists
                                    break;
                                case '2':   // back button exists, is currently disabled
                                    if ("0" == buttonData[1])   // back button is being shut off for whatever reason
                                    { }
                                    break;
                                default:
                                    break;
                            }
                        }
                        break;
                    case InstallMessage.ActionData:
                        this.progressCounter.ProcessMessage(messageType);
                        break;
                    case InstallMessage.ActionStart:
                        this.progressCounter.ProcessMessage(messageType);

                        String actionMessage = ParseActionStartMessage(messageString);
                        if (!String.IsNullOrEmpty(actionMessage))
                        {
                            this.progressControl.textBox1.Text += actionMessage + "\n";
                            this.progressControl.textBox1.ScrollToEnd();

                            if (actionMessage.ToLower().StartsWith("publishing product information"))
                            {
                                this.PublishedProductInformation = true;
                            }

                            if (actionMessage.ToLower().StartsWith("removing backup files"))
                            {
                                this.RemovedBackupFiles = true;
                            }
                        }
                        break;
                    case InstallMessage.Error:   // Errors will be sent this way if Suppression isn't on
                        return (MessageResult)System.Windows.Forms.MessageBox.Show(messageString, "Error", buttons, icon);
                    case InstallMessage.FatalExit:
                        return (MessageResult)System.Windows.Forms.MessageBox.Show(messageString, "Fatal Error", buttons, icon);
                    case InstallMessage.Progress:
                        // This should be sent after an Action.  Use this to report progress to your user
                        
                        // Parse the string
                        string[] parsedString = _ParseProgressString(messageString);

                        if (parsedString == null || parsedString[0] == null) // bail if the message has a bad format
                        {
                            return MessageResult.OK;
                        }

                        // Create a Record Item
                        Record record = new Record(parsedString);

                        // Process the Record
                        this.progressCounter.ProcessProgressMessage(record);
                        break;
                    case InstallMessage.Warning:
                        return (MessageResult)System.Windows.Forms.MessageBox.Show(messageString, "Warning", buttons, icon);
                    default:
                        break;
                }

                if (this.RemovedBackupFiles && this.PublishedProductInformation && !this.showedFinish)
                {
                    this.showedFinish = true;
                    this.finishedControl.ShowCompleted();
                    this.m_Wizard.ActivePage = this.pageFinished;
                }

                // was this the result of the cancel button being pressed
                if (this.canceled)
                {
                    this.canceled = false;
                    rc = MessageResult.Cancel;
                }

            }
            catch (System.Exception)
            {
                // We'll just let errors pass through till the parameters are configured correctly.
            }
            return rc;
        }

        internal void EnableExit()
        {
            if (this.IsInstalling == false)
                Close();
            else
                this.IsInstalling = false;
        }

        private void Wizard_OnFinishClick(object sender, RoutedEventArgs e)
        {
            Close();
        }

        private void Wizard_OnCancelClick(object sender, RoutedEventArgs ea)
        {
            // The behavior we want is to confirm canceling the setup wizard, but if we don't want to make the user dig
            // through themselves since we have custom actions to roll back the installation that started beore.
            if (this.IsInstalling == true)
            {
                if (MessageBox.Show("Click OK to cancel the setup wizard.", "Confirm Setup Cancel", MessageBoxButton.OKCancel, MessageBoxImage.Question) == MessageBoxResult.OK)
                    this.canceled = true;
            }
            else
                Close();
        }

        private string[] _ParseCommonData(string s)
        {
            /* Method that is used to parse strings that are formated in such a way that:	"Key1:Value Key2:Value Key3:Value"
            * This function will return an array of strings where arrray[0] = Value;  array[1] = Value2;  etc
            */
            string[] saResults = new string[3];
            Regex parsingPattern = new Regex(@"\d:\w+\s");

            // we need to ensure that we only get 1 match for each Key and place them in the proper position
            // in our string array
            int replaceSpot = 0;
            foreach (Match matchResult in parsingPattern.Matches(s))
            {
                if (replaceSpot > 3)
                    return null;    //bail out if we somehow have more matches than required
                // remove the "digit:" portion of the match so we just have the value
                // stored in the match
                saResults[replaceSpot++] = matchResult.Value.Substring(matchResult.Value.IndexOf(":") + 1).Trim();
            }
            return saResults;
        }

        private string[] _ParseProgressString(string s)
        {
            /* Method that is used to parse strings that are formated in such a way that:	"Key1: Value2 Key2: Value2 Key3: Value3 Key4: Value4"
            * This function will return an array of strings where arrray[0] = Value;  array[1] = Value2;  etc
            */
            string[] saResults = new string[4];
            Regex parsingPattern = new Regex(@"\d:\s\d+\s");

            // we need to ensure that we only get 1 match for each Key and place them in the proper position
            // in our string array
            int replaceSpot = 0;
            foreach (Match matchResult in parsingPattern.Matches(s))
            {
                if (replaceSpot > 4)
                    return null;    //bail out if we somehow have more matches than required
                // remove the "digit:" portion of the match so we just have the value
                // stored in the match
                saResults[replaceSpot++] = matchResult.Value.Substring(matchResult.Value.IndexOf(":") + 2).Trim();
            }
            return saResults;
        }

        #endregion
    }
}
