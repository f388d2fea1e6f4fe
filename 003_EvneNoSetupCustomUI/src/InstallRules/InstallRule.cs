/*
 * Defines the outcomes of an install check and the base rule class. Run calls the subclass's
 * Check, stores its result and message, and turns any exception into Failed with the exception's
 * message.
 */
using System;

namespace EvneNo.Setup.CustomUI.InstallRules
{
    public enum RuleResult
    {
        NotRun,
        Passed,
        Warning,
        Failed
    }

    /// <summary>
    /// A check run on the rule runner page before installing; the install goes on only when none has failed
    /// </summary>
    public abstract class InstallRule
    {
        protected InstallRule(SessionViewModel viewModel, string name)
        {
            this.ViewModel = viewModel;
            this.Name = name;
            // The rule stays NotRun until Run is first called, so it can be listed before anything
            // is checked.
            this.Result = RuleResult.NotRun;
        }

        protected SessionViewModel ViewModel { get; private set; }

        public string Name { get; private set; }

        public RuleResult Result { get; private set; }

        public string Message { get; private set; }

        public void Run()
        {
            string message = string.Empty;
            try
            {
                this.Result = this.Check(out message);
            }
            catch (Exception ex)
            {
                this.Result = RuleResult.Failed;
                message = ex.Message;
            }
            // Set on every run, replacing the text of the previous run, so running the rules again
            // after a settings change shows fresh results.
            this.Message = message;
        }

        protected abstract RuleResult Check(out string message);
    }
}
