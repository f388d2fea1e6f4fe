namespace EvneNo.Server.Data.Export
{
	public enum OutputFormat
	{
		None = 0,
		Excel = 1,
		CSV = 2,
		PDF = 3,

		// The name the console uses
		Text = CSV
	}
}
