/*
 * Code-behind for the progress page, which only loads its XAML-defined layout.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Resources;

namespace EvneNo.Setup.CustomUI.Controls
{
    public partial class Progress : UserControl
    {
        public Progress()
        {
            InitializeComponent();
        }
    }
}
