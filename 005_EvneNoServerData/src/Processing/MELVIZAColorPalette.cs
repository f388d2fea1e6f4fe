/*
 * Holds a fixed palette of named blue and gray shades, built once in the static constructor.
 * Callers can get a shade by name or take all shades as an array.
 */
using System.Collections.Generic;
using System.Drawing;
using System.Linq;

namespace EvneNo.Server.Data.Processing
{
    public static class MELVIZAColorPalette
    {
        #region data

        public static readonly Dictionary<string, Color> Colors;
        static MELVIZAColorPalette()
        {
            // Blue1 to Blue12 and Gray1 to Gray8 are added out of numeric order. Each Gray entry
            // has equal red, green and blue values, and each step is 20 darker, from 234 at Gray1
            // to 94 at Gray8.
            Colors = new Dictionary<string, Color>();

            Colors.Add("Blue5", Color.FromArgb(141, 180, 227));
            Colors.Add("Blue7", Color.FromArgb(79, 129, 189));
            Colors.Add("Blue3", Color.FromArgb(184, 204, 228));
            Colors.Add("Gray5", Color.FromArgb(154, 154, 154));
            Colors.Add("Blue8", Color.FromArgb(55, 96, 145));
            Colors.Add("Gray4", Color.FromArgb(174, 174, 174));
            Colors.Add("Blue9", Color.FromArgb(31, 73, 125));
            Colors.Add("Blue4", Color.FromArgb(149, 179, 215));
            Colors.Add("Gray7", Color.FromArgb(114, 114, 114));
            Colors.Add("Gray2", Color.FromArgb(214, 214, 214));
            Colors.Add("Blue10", Color.FromArgb(37, 64, 97));
            Colors.Add("Blue2", Color.FromArgb(197, 217, 241));
            Colors.Add("Gray3", Color.FromArgb(194, 194, 194));
            Colors.Add("Gray6", Color.FromArgb(134, 134, 134));
            Colors.Add("Blue11", Color.FromArgb(23, 55, 93));
            Colors.Add("Blue1", Color.FromArgb(219, 229, 241));
            Colors.Add("Gray1", Color.FromArgb(234, 234, 234));
            Colors.Add("Blue6", Color.FromArgb(83, 142, 213));
            Colors.Add("Gray8", Color.FromArgb(94, 94, 94));
            Colors.Add("Blue12", Color.FromArgb(15, 37, 63));
        }
        #endregion

        public static Color[] GetAsArray()
        {
            // Array position follows the dictionary's enumeration, not the numbers in the names. A
            // caller that needs a given shade should look it up by name in Colors.
            return Colors.Values.ToArray();
        }
    }
}
