/*
 * Defines the database install rules, which read the connection settings from the SessionViewModel
 * and query the server through DbHelper. When a query fails, a rule fails and reports as its
 * message the text that the DbHelper call put in its out argument. Exceptions are turned into
 * failures by InstallRule.Run. Windows-authenticated application logins and database upgrades skip
 * the checks that do not apply to them, and an upgrade yields a Warning rather than a failure.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using EvneNo.Setup.InstallUtilities;

namespace EvneNo.Setup.CustomUI.InstallRules
{
    public class DatabaseLoginAuthRule : InstallRule
    {
        public DatabaseLoginAuthRule(SessionViewModel viewModel) : base(viewModel, "Database login authentication")
        {
        }

        protected override RuleResult Check(out string message)
        {
            // a SQL Server login needs a server that accepts SQL Server authentication
            message = string.Empty;
            // With Windows authentication for the application login, SQL Server authentication is
            // not needed, so the server's mode is not queried.
            if (this.ViewModel.DatabaseApplicationUseSSPI)
            {
                return RuleResult.Passed;
            }
            SessionViewModel vm = this.ViewModel;
            string integratedOnly;
            // Queried over the admin connection, using the admin's own SSPI choice and
            // credentials.
            if (!DbHelper.DbFetchScalar("select SERVERPROPERTY('IsIntegratedSecurityOnly')",
                DbHelper.BuildConnectionString(vm.DatabaseServer, vm.DatabaseAdminUseSSPI, vm.DatabaseAdminUser, vm.DatabaseAdminPassword, String.Empty), out integratedOnly))
            {
                // On a failed query, the out value holds the text to show rather than a property
                // value.
                message = integratedOnly;
                return RuleResult.Failed;
            }
            // SERVERPROPERTY('IsIntegratedSecurityOnly') returns 1 when the server accepts only
            // Windows authentication; any other text, such as 0, passes.
            if (integratedOnly == "1")
            {
                message = "The database server accepts Windows authentication only.";
                return RuleResult.Failed;
            }
            return RuleResult.Passed;
        }
    }

    public class AdminConnectionTestRule : InstallRule
    {
        public AdminConnectionTestRule(SessionViewModel viewModel) : base(viewModel, "Administrator database connection")
        {
        }

        protected override RuleResult Check(out string message)
        {
            SessionViewModel vm = this.ViewModel;
            message = string.Empty;
            // A false result is reported as a server that is too old, while an exception from the
            // call becomes a failure that carries its own message, through Run.
            if (!DbHelper.CheckSQLServerVersion(DbHelper.BuildConnectionString(vm.DatabaseServer, vm.DatabaseAdminUseSSPI, vm.DatabaseAdminUser, vm.DatabaseAdminPassword, String.Empty)))
            {
                message = "SQL Server 2005 or later is required.";
                return RuleResult.Failed;
            }
            return RuleResult.Passed;
        }
    }

    public class ApplicationConnectionTestRule : InstallRule
    {
        public ApplicationConnectionTestRule(SessionViewModel viewModel) : base(viewModel, "Application database connection")
        {
        }

        protected override RuleResult Check(out string message)
        {
            // a Windows login is the web server's account, created by setup, so only a SQL Server login can be tried here
            SessionViewModel vm = this.ViewModel;
            message = string.Empty;
            if (vm.DatabaseApplicationUseSSPI)
            {
                return RuleResult.Passed;
            }
            string result;
            // The false argument takes the place of the SSPI flag, so the application's SQL login
            // is used; select 1 only proves that the login can connect.
            if (!DbHelper.DbFetchScalar("select 1", DbHelper.BuildConnectionString(vm.DatabaseServer, false, vm.DatabaseApplicationUser, vm.DatabaseApplicationPassword, String.Empty), out result))
            {
                message = result;
                return RuleResult.Failed;
            }
            return RuleResult.Passed;
        }
    }

    public class DatabaseAlreadyExists : InstallRule
    {
        public DatabaseAlreadyExists(SessionViewModel viewModel) : base(viewModel, "Database name")
        {
        }

        protected override RuleResult Check(out string message)
        {
            // a new install must not overwrite an existing database
            SessionViewModel vm = this.ViewModel;
            message = string.Empty;
            // An upgrade expects the database to exist already, so the check is skipped.
            if (vm.IsDatabaseUpgrade)
            {
                return RuleResult.Passed;
            }
            List<string> databases;
            // On failure DbFetch fills message itself, so the rule returns without setting it.
            if (!DbHelper.DbFetch("select name from sys.databases", DbHelper.BuildConnectionString(vm.DatabaseServer, vm.DatabaseAdminUseSSPI, vm.DatabaseAdminUser, vm.DatabaseAdminPassword, String.Empty), out databases, out message))
            {
                return RuleResult.Failed;
            }
            // The match ignores case: with a database named Reports on the server, entering
            // REPORTS fails.
            if (databases.Contains(vm.DatabaseName, StringComparer.OrdinalIgnoreCase))
            {
                message = "The database " + vm.DatabaseName + " already exists.";
                return RuleResult.Failed;
            }
            return RuleResult.Passed;
        }
    }

    public class WarnOnUpgradeRule : InstallRule
    {
        public WarnOnUpgradeRule(SessionViewModel viewModel) : base(viewModel, "Upgrade")
        {
        }

        protected override RuleResult Check(out string message)
        {
            message = string.Empty;
            // Returns Warning instead of Failed, so the backup reminder is shown without the rule
            // failing.
            if (this.ViewModel.IsUpgrade)
            {
                message = "Back up the database " + this.ViewModel.DatabaseName + " before upgrading.";
                return RuleResult.Warning;
            }
            return RuleResult.Passed;
        }
    }
}
