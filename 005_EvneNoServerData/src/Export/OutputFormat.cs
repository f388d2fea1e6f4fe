namespace EvneNo.Server.Data.Export
{
	public enum OutputFormat
	{
		None = 0,
		Excel = 1,
		CSV = 2,
		PDF = 3,

		// Names the console uses
		Csv = CSV,
		Text = CSV
	}
}
