namespace EvneNo.Console.Web
{
	/// <summary>
	/// Constants shared by the server code and the page scripts.
	/// </summary>
	public static class ServerConstants
	{
		/// <summary>
		/// The script namespace the page's scripts and constants live in.
		/// </summary>
		public const string ScriptNs = "Melviza";
	}
}
