/*
 * Describes one exported column as a data contract: its title, relative width and alignment. The
 * parameterless and two-argument constructors both leave the alignment Left. A column built with
 * no arguments also has a null title and a width of 0, which takes the default.
 */
using System.Runtime.Serialization;

namespace EvneNo.Server.Data.Export
{
	[DataContract(Namespace = "http://www.evneno.com/Services/Console")]
	public class ExportColumnConfig
	{
		public ExportColumnConfig()
		{
			Alignment = FieldAlignment.Left;
		}

		public ExportColumnConfig(string title, double width)
			: this(title, width, FieldAlignment.Left)
		{
		}

		public ExportColumnConfig(string title, double width, FieldAlignment alignment)
		{
			Title = title;
			Width = width;
			Alignment = alignment;
		}

		[DataMember]
		public string Title { get; set; }

		/// <summary>
		/// The relative width of the column; 0 takes the default.
		/// </summary>
		[DataMember]
		public double Width { get; set; }

		[DataMember]
		public FieldAlignment Alignment { get; set; }
	}
}
