/*
 * Checks the setup UI's install rules and its progress counter. Each rule is built around a
 * SessionViewModel and reads its inputs from it, so a test can change a view model property and
 * call Run again on the same rule to see a new Result. The last test feeds Windows Installer
 * progress records to the counter and checks the weighted fraction it reports.
 */
using System;
using EvneNo.Setup.CustomUI;
using EvneNo.Setup.CustomUI.InstallRules;
using EvneNo.Setup.InstallUtilities.IIS;
using Microsoft.Deployment.WindowsInstaller;
using Xunit;
using Record = Microsoft.Deployment.WindowsInstaller.Record;

namespace EvneNo.Tests.Setup
{
    public class CustomUITests
    {
        [Fact]
        public void IISWebsiteBindingRule_NeedsASiteWithAnHttpBinding()
        {
            SessionViewModel vm = new SessionViewModel();
            // The rule keeps a reference to vm, so later assignments to vm.IISWebsite are seen by
            // this same instance.
            IISWebsiteBindingRule rule = new IISWebsiteBindingRule(vm);
            rule.Run();
            Assert.Equal(RuleResult.Failed, rule.Result);

            // A site with only an HTTPS binding still fails; the rule passes only once an HTTP
            // binding is present.
            vm.IISWebsite = new Site() { SiteName = "Secure", HttpsBinding = IISTool.parseBindingInfo("*:443:") };
            rule.Run();
            Assert.Equal(RuleResult.Failed, rule.Result);

            vm.IISWebsite.HttpBinding = IISTool.parseBindingInfo("*:80:");
            rule.Run();
            Assert.Equal(RuleResult.Passed, rule.Result);
        }

        [Fact]
        public void InstallRulesPassed_AllowsWarningsButNoFailure()
        {
            // IsUpgrade makes the upgrade rule report Warning, and the test checks that a warning
            // does not turn InstallRulesPassed false.
            SessionViewModel vm = new SessionViewModel() { IsUpgrade = true, IsDatabaseUpgrade = true, DatabaseName = "EvneNo" };
            vm.InstallRules.Add(new WarnOnUpgradeRule(vm));
            vm.InstallRules.Add(new DatabaseAlreadyExists(vm));
            foreach (InstallRule rule in vm.InstallRules)
            {
                rule.Run();
            }
            Assert.Equal(RuleResult.Warning, vm.InstallRules[0].Result);
            Assert.True(vm.InstallRulesPassed);

            // no database server was given: the connection cannot be made and the rule says why
            AdminConnectionTestRule adminRule = new AdminConnectionTestRule(vm);
            // The rule is added to vm.InstallRules so that InstallRulesPassed takes its Failed
            // result into account.
            vm.InstallRules.Add(adminRule);
            adminRule.Run();
            Assert.Equal(RuleResult.Failed, adminRule.Result);
            Assert.NotEmpty(adminRule.Message);
            Assert.False(vm.InstallRulesPassed);
        }

        [Fact]
        public void OperatingSystemRule_FailsOffWindows()
        {
            OperatingSystemRule rule = new OperatingSystemRule(new SessionViewModel());
            rule.Run();
            // The expected result follows the host's platform, so the test holds on Windows and
            // elsewhere.
            Assert.Equal(Environment.OSVersion.Platform == PlatformID.Win32NT ? RuleResult.Passed : RuleResult.Failed, rule.Result);
        }

        [Fact]
        public void InstallProgressCounter_WeighsScriptGenerationAndExecution()
        {
            // With a weight of 0.5, a reset to 100 ticks in script generation and then 50 ticks
            // gives 0.5 × 50/100 = 0.25.
            InstallProgressCounter counter = new InstallProgressCounter(0.5);
            counter.ProcessProgressMessage(new Record("0", "100", "0", "1"));
            counter.ProcessProgressMessage(new Record("2", "50"));
            Assert.Equal(0.25, counter.Progress, 3);

            // execution: each ActionData message moves by the step of the action info
            counter.ProcessProgressMessage(new Record("0", "200", "0", "0"));
            // Field 3 set to 1 makes each ActionData message advance by 20 ticks: five messages
            // give 100 of 200, so 0.5 + 0.5 × 100/200 = 0.75.
            counter.ProcessProgressMessage(new Record("1", "20", "1"));
            for (int i = 0; i < 5; i++)
            {
                counter.ProcessMessage(InstallMessage.ActionData);
            }
            Assert.Equal(0.75, counter.Progress, 3);
        }
    }
}
