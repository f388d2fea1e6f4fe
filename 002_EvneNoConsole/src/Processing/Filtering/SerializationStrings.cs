namespace EvneNo.Console.Processing.Filtering
{
	/// <summary>
	/// Names used by the data contracts of the filters.
	/// </summary>
	public static class SerializationStrings
	{
		public const string XmlNamespace = "http://www.evneno.com";
	}
}
