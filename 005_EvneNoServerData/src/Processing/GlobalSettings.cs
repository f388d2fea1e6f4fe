/*
 * Settings whose id is the empty GUID, which GetId returns and Read passes on; CompanyName is set
 * through SetValue, and Init loads it from the common app settings only while it is still null, so
 * a value already present is kept.
 */
using System;
using System.Runtime.Serialization;
using EvneNo.Config;

namespace EvneNo.Server.Data.Processing
{
	[DataContract(Name = "Settings", Namespace = "http://www.evneno.com")]
	public class GlobalSettings : WebProfileSettings
	{
		private static string Id = Guid.Empty.ToString();

		protected override string GetId()
		{
			return Id;
		}

		public static GlobalSettings Read()
		{
			return Read<GlobalSettings>(Id);
		}

		public override bool Save()
		{
			return Save<GlobalSettings>();
		}

		[DataMember]
		public string CompanyName
		{
			get
			{
				return companyName;
			}
			set
			{
				SetValue("CompanyName", ref companyName, value);
			}
		}

		protected override void Init()
		{
			if (companyName == null)
			{
				companyName = ConfigHelper.GetCommonAppSettingsValue("CompanyName");
			}
		}
		
		private string companyName;
	}
}
