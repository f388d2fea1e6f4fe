/*
 * Code-behind of the admin connection control. A PasswordBox password cannot be bound, so the
 * change handler copies it into the SessionViewModel's DatabaseAdminPassword.
 */
using System.Windows;
using System.Windows.Controls;

namespace EvneNo.Setup.CustomUI.Controls
{
    public partial class AdminDatabaseConnection : UserControl
    {
        public AdminDatabaseConnection()
        {
            InitializeComponent();
        }

        private void passwordBox1_PasswordChanged(object sender, RoutedEventArgs e)
        {
            ((SessionViewModel)this.DataContext).DatabaseAdminPassword = passwordBox1.Password;
        }
    }
}
