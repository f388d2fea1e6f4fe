/*
 * Checks two pairs of password boxes on a wizard page, one for the database encryption passphrase
 * and one for the console admin password. Each check stores the typed value and a match flag in
 * the SessionViewModel held in DataContext. It also enables the parent WizardPage's Next button
 * only when both pairs are confirmed. SetupPasswords needs DataContext set and the control placed
 * directly inside a WizardPage, since both are cast without checks.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace EvneNo.Setup.CustomUI.Controls
{
    public partial class ApplicationPasswords : UserControl
    {
        public ApplicationPasswords()
        {
            InitializeComponent();
        }

        public void SetupPasswords()
        {
            // show what the session already holds (upgrade) or was typed before
            SessionViewModel vm = (SessionViewModel)this.DataContext;
            // Both boxes of a pair get the same stored value, so a prefilled value already matches
            // its confirmation; null becomes an empty string.
            passwordBox1.Password = passwordBox2.Password = vm.DatabaseEncryptionPassphrase ?? string.Empty;
            passwordBox3.Password = passwordBox4.Password = vm.ConsoleAdminPassword ?? string.Empty;
            ((WizardPage)this.Parent).CanGoNext = vm.PasswordsOkay;
        }

        /// <summary>
        /// While the confirmation box is empty, typing here changes nothing in the view model, so
        /// no mismatch is recorded before confirmation starts.
        /// </summary>
        private void passwordBox1_KeyUp(object sender, KeyEventArgs e)
        {
            if (string.IsNullOrEmpty(passwordBox2.Password))
            {
                return;
            }

            CheckEncryptionPassphrase();
        }

        private void passwordBox2_KeyUp(object sender, KeyEventArgs e)
        {
            CheckEncryptionPassphrase();
        }

        /// <summary>
        /// The pair counts as okay only when both entries are equal and not empty: "abc"/"abc" is
        /// okay, while "abc"/"ab" and ""/"" are not. PasswordsOkay combines this flag with the
        /// admin flag last stored by CheckConsoleAdminPassword.
        /// </summary>
        private void CheckEncryptionPassphrase()
        {
            ((SessionViewModel)this.DataContext).DatabaseEncryptionPassphrase = passwordBox1.Password;
            ((SessionViewModel)this.DataContext).DatabaseEncryptionPassphraseOkay = passwordBox1.Password == passwordBox2.Password &&
                !string.IsNullOrEmpty(passwordBox1.Password);

            ((SessionViewModel)this.DataContext).PasswordsOkay = ((SessionViewModel)this.DataContext).DatabaseEncryptionPassphraseOkay &&
                ((SessionViewModel)this.DataContext).ConsoleAdminPasswordOkay;
            ((WizardPage)this.Parent).CanGoNext = ((SessionViewModel)this.DataContext).PasswordsOkay;
        }

        /// <summary>
        /// This mirrors CheckEncryptionPassphrase for boxes 3 and 4, and reads the stored
        /// passphrase flag to recompute PasswordsOkay.
        /// </summary>
        private void CheckConsoleAdminPassword()
        {
            ((SessionViewModel)this.DataContext).ConsoleAdminPassword = passwordBox3.Password;
            ((SessionViewModel)this.DataContext).ConsoleAdminPasswordOkay = passwordBox3.Password == passwordBox4.Password &&
                !string.IsNullOrEmpty(passwordBox3.Password);

            ((SessionViewModel)this.DataContext).PasswordsOkay = ((SessionViewModel)this.DataContext).DatabaseEncryptionPassphraseOkay &&
                ((SessionViewModel)this.DataContext).ConsoleAdminPasswordOkay;
            ((WizardPage)this.Parent).CanGoNext = ((SessionViewModel)this.DataContext).PasswordsOkay;
        }

        /// <summary>
        /// As with passwordBox1, nothing is checked until the confirmation box has content.
        /// </summary>
        private void passwordBox3_KeyUp(object sender, KeyEventArgs e)
        {
            if (string.IsNullOrEmpty(passwordBox4.Password))
            {
                return;
            }

            CheckConsoleAdminPassword();
        }

        private void passwordBox4_KeyUp(object sender, KeyEventArgs e)
        {
            CheckConsoleAdminPassword();
        }
    }
}
