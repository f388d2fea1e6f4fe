/*
 * Maps a bound value to Visibility for WPF bindings. A value whose text parses as true gives
 * Visible, false gives Collapsed, and anything else stays Visible.
 */
using System;
using System.Windows.Data;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media.Effects;

namespace EvneNo.Setup.CustomUI.Converters
{
    public class BoolToHiddenVisibility : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            Visibility visibility = Visibility.Visible;

            try
            {
                // bool.Parse accepts "true" or "false" in any case, with surrounding whitespace.
                // Null, which throws on ToString, and unparsable text fall to the catch and keep
                // the Visible default.
                bool state = bool.Parse(value.ToString());
                if (state)
                {
                    visibility = Visibility.Visible;
                }
                else
                {
                    visibility = Visibility.Collapsed;
                }
            }
            catch (Exception)
            {
            }

            return visibility;
        }

        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            // The value is passed back unchanged, with no conversion to bool.
            return value;
        }
    }
}
