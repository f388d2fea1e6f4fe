/*
 * Holds a value with its PermissionDescriptionAttribute; only the constructor sets them.
 */
namespace EvneNo.Server.Data.Security
{
	public class SecureItemInfo<T>
	{
		public SecureItemInfo(T value, PermissionDescriptionAttribute description)
		{
			Value = value;
			Description = description;
		}

		public T Value { get; private set; }
		public PermissionDescriptionAttribute Description { get; private set; }
	}
}
