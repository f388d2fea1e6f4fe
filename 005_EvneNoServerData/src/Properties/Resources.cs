using System.IO;
using System.Reflection;

namespace EvneNo.Server.Data.Properties
{
	/// <summary>
	/// The report's images (blank placeholders, embedded beside this file) and fonts.
	/// The fonts are DejaVu Sans from Debian's fonts-dejavu-core, read from the system's font folder.
	/// </summary>
	internal static class Resources
	{
		private const string FontsFolder = "/usr/share/fonts/truetype/dejavu";

		private static byte[] GetImage(string name)
		{
			using (var stream = Assembly.GetExecutingAssembly().GetManifestResourceStream("EvneNo.Server.Data.Properties." + name + ".png"))
			using (var memory = new MemoryStream())
			{
				stream.CopyTo(memory);
				return memory.ToArray();
			}
		}

		internal static byte[] ReportHeaderLogo
		{
			get { return GetImage("ReportHeaderLogo"); }
		}

		internal static byte[] ReportHeaderHorizontalStrip
		{
			get { return GetImage("ReportHeaderHorizontalStrip"); }
		}

		internal static byte[] ReportFooterHorizontalStrip
		{
			get { return GetImage("ReportFooterHorizontalStrip"); }
		}

		internal static byte[] ReportFooterPageNoStrip
		{
			get { return GetImage("ReportFooterPageNoStrip"); }
		}

		internal static byte[] Calibri
		{
			get { return File.ReadAllBytes(Path.Combine(FontsFolder, "DejaVuSans.ttf")); }
		}

		internal static byte[] CalibriBold
		{
			get { return File.ReadAllBytes(Path.Combine(FontsFolder, "DejaVuSans-Bold.ttf")); }
		}
	}
}
