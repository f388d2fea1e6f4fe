/*
 * Defines the system install rules: the operating system version, the presence of IIS, IIS 6
 * metabase compatibility, and the chosen web site's HTTP binding. When passing, most of them
 * report what they found; when failing, they state the requirement.
 */
using System;
using EvneNo.Setup.InstallUtilities.IIS;

namespace EvneNo.Setup.CustomUI.InstallRules
{
    public class OperatingSystemRule : InstallRule
    {
        public OperatingSystemRule(SessionViewModel viewModel) : base(viewModel, "Operating system")
        {
        }

        protected override RuleResult Check(out string message)
        {
            // IIS 6 came with Windows Server 2003 (5.2)
            OperatingSystem os = Environment.OSVersion;
            message = os.VersionString;
            // Versions compare component by component, so 5.2, 6.0 and later pass while 5.1 fails,
            // as does any platform other than NT.
            if (os.Platform != PlatformID.Win32NT || os.Version < new Version(5, 2))
            {
                message = "Windows Server 2003 or later is required; found " + os.VersionString + ".";
                return RuleResult.Failed;
            }
            return RuleResult.Passed;
        }
    }

    public class IISVersionRule : InstallRule
    {
        public IISVersionRule(SessionViewModel viewModel) : base(viewModel, "IIS version")
        {
        }

        protected override RuleResult Check(out string message)
        {
            // Set before the installed check so a passing rule shows the version found, cast to
            // int; the message is replaced when IIS is missing.
            message = "IIS " + (int)IISTool.GetIISVersion();
            if (!IISTool.IsIISInstalled())
            {
                message = "IIS 6 or IIS 7 is required.";
                return RuleResult.Failed;
            }
            return RuleResult.Passed;
        }
    }

    public class IISMetabaseRule : InstallRule
    {
        public IISMetabaseRule(SessionViewModel viewModel) : base(viewModel, "IIS 6 metabase compatibility")
        {
        }

        protected override RuleResult Check(out string message)
        {
            // the web applications are set up through the IIS 6 metabase
            message = string.Empty;
            if (!IISTool.HasMetabaseCompatibility())
            {
                message = "IIS 6 Metabase Compatibility is required.";
                return RuleResult.Failed;
            }
            return RuleResult.Passed;
        }
    }

    public class IISWebsiteBindingRule : InstallRule
    {
        public IISWebsiteBindingRule(SessionViewModel viewModel) : base(viewModel, "Web site binding")
        {
        }

        protected override RuleResult Check(out string message)
        {
            // the console is browsed at http://host/Console
            Site site = this.ViewModel.IISWebsite;
            message = string.Empty;
            if (site == null)
            {
                message = "No web site was selected.";
                return RuleResult.Failed;
            }
            // A missing binding, or one with port 0, counts as having no HTTP binding.
            if (site.HttpBinding == null || site.HttpBinding.Port == 0)
            {
                message = "The web site " + site.SiteName + " has no HTTP binding.";
                return RuleResult.Failed;
            }
            // For example, a site named Default Web Site bound to port 80 reports "Default Web
            // Site on port 80".
            message = site.SiteName + " on port " + site.HttpBinding.Port;
            return RuleResult.Passed;
        }
    }
}
