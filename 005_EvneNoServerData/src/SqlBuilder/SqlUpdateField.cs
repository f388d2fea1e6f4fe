/*
 * One column=value assignment rendered through SqlHelper.GetFormatedValue; the two-argument
 * constructors choose Value mode for a string and Raw mode for any other object, by the argument's
 * compile-time type.
 */
namespace EvneNo.Server.Data.SqlBuilder
{
	public class SqlUpdateField
	{
		public SqlUpdateField(string field, string value)
			:this(field, ValueMode.Value, value)
		{
		}

		public SqlUpdateField(string field, object value)
			: this(field, ValueMode.Raw, value)
		{
		}

		public SqlUpdateField(string field, ValueMode valueMode, object value)
		{
			Field = field;
			ValueMode = valueMode;
			Value = value;
		}

		public string Field { get; set; }
		public ValueMode ValueMode { get; set; }
		public object Value { get; set; }

		public override string ToString()
		{
			return Field + "=" + SqlHelper.GetFormatedValue(ValueMode, Value);
		}
	}
}
