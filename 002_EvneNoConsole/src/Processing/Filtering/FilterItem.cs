using System;
using System.Runtime.Serialization;

namespace EvneNo.Console.Processing.Filtering
{
	[DataContract( Name = "Item", Namespace = "http://www.evneno.com" )]
	public abstract class FilterItem
	{
		/// <summary>
		/// Empty constructor for the serializer.
		/// </summary>
		public FilterItem()
		{
		}

		/// <summary>
		/// Constructor for inherited classes.
		/// </summary>
		/// <param name="id">The filter ID.</param>
		/// <param name="name">Name of the filter.</param>
		/// <exception cref="ArgumentException"/>
		protected FilterItem( int id, string name )
		{
			if ( String.IsNullOrEmpty( name ) )
			{
				throw new ArgumentException( "name is null or empty.", "name" );
			}

			this.Id = id;
			this.Name = name;
		}

		/// <summary>
		/// Gets the filter name.
		/// </summary>
		[DataMember]
		public string Name
		{
			get;
			private set;
		}

		/// <summary>
		/// Gets the filter ID.
		/// </summary>
		[DataMember]
		public int Id
		{
			get;
			private set;
		}

		/// <summary>
		/// Creates a condition instance.
		/// </summary>
		/// <returns>The method returns a new instance of a matching condition.</returns>
		public abstract IFilterCondition CreateCondition();
	}
}
