using System.Windows.Controls;
using EvneNo.Setup.CustomUI.InstallRules;

namespace EvneNo.Setup.CustomUI.Controls
{
    public partial class RuleRunner : UserControl
    {
        public RuleRunner()
        {
            InitializeComponent();
        }

        // runs the install rules and lets the install go on only when none has failed
        public void RunRules()
        {
            SessionViewModel vm = (SessionViewModel)this.DataContext;
            foreach (InstallRule rule in vm.InstallRules)
            {
                rule.Run();
            }
            this.listRules.Items.Refresh();
            ((WizardPage)this.Parent).CanGoNext = vm.InstallRulesPassed;
        }
    }
}
