/*
 * Code-behind of the application connection control. A PasswordBox password cannot be bound, so
 * the change handler copies it into the SessionViewModel's DatabaseApplicationPassword.
 */
using System.Windows;
using System.Windows.Controls;

namespace EvneNo.Setup.CustomUI.Controls
{
    public partial class ApplicationDatabaseConnection : UserControl
    {
        public ApplicationDatabaseConnection()
        {
            InitializeComponent();
        }

        private void passwordBox1_PasswordChanged(object sender, RoutedEventArgs e)
        {
            ((SessionViewModel)this.DataContext).DatabaseApplicationPassword = passwordBox1.Password;
        }
    }
}
