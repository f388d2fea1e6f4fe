/*
 * Code-behind of the database selection control, which does nothing beyond loading its XAML.
 */
using System.Windows.Controls;

namespace EvneNo.Setup.CustomUI.Controls
{
    public partial class DatabaseSelection : UserControl
    {
        public DatabaseSelection()
        {
            InitializeComponent();
        }
    }
}
