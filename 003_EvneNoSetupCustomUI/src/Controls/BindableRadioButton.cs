using System;
using System.Windows;
using System.Windows.Controls;

namespace EvneNo.Setup.CustomUI.Controls
{
    /// <summary>
    /// A RadioButton whose IsCheckedReal stays bound both ways when another button of its group is checked
    /// (IsChecked loses its binding then)
    /// </summary>
    public class BindableRadioButton : RadioButton
    {
        public static readonly DependencyProperty IsCheckedRealProperty = DependencyProperty.Register("IsCheckedReal", typeof(bool), typeof(BindableRadioButton),
            new FrameworkPropertyMetadata(false, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
                (d, e) => ((BindableRadioButton)d).IsChecked = (bool)e.NewValue));

        public bool IsCheckedReal
        {
            get { return (bool)GetValue(IsCheckedRealProperty); }
            set { SetValue(IsCheckedRealProperty, value); }
        }

        protected override void OnChecked(RoutedEventArgs e)
        {
            base.OnChecked(e);
            this.IsCheckedReal = true;
        }

        protected override void OnUnchecked(RoutedEventArgs e)
        {
            base.OnUnchecked(e);
            this.IsCheckedReal = false;
        }
    }
}
