/*
 * Maps each string ID to its console text, and returns the enum member's name for any ID without a
 * case.
 */
namespace EvneNo.Console.Web
{
	public enum StringId
	{
		SavedReports
	}

	/// <summary>
	/// The console's texts.
	/// </summary>
	public static class Res
	{
		public static string Get(StringId id)
		{
			switch (id)
			{
				case StringId.SavedReports:
					return "Saved Reports";
				default:
					return id.ToString();
			}
		}
	}
}
