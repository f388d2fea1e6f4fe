using System;
using System.Configuration;
using System.DirectoryServices;
using System.Web;
using System.Web.Configuration;

namespace EvneNo.Config
{
	/// <summary>
	/// The directory the LDAP tags query (the "adConfiguration" section of the common configuration file, which
	/// the console edits and the server service reads).
	/// </summary>
	public class ADConfiguration : ConfigurationSection
	{
		public const string SectionName = "adConfiguration";

		public static readonly SectionHandler Handler = new SectionHandler();

		public static ADConfiguration Current
		{
			get { return Handler.Current; }
		}

		/// <summary>
		/// The LDAP path of the directory's root, e.g. LDAP://host/dc=example,dc=com.
		/// </summary>
		[ConfigurationProperty("path", DefaultValue = "")]
		public string Path
		{
			get { return (string)this["path"]; }
			set { this["path"] = value; }
		}

		[ConfigurationProperty("user", DefaultValue = "")]
		public string User
		{
			get { return (string)this["user"]; }
			set { this["user"] = value; }
		}

		[ConfigurationProperty("password", DefaultValue = "")]
		public string Password
		{
			get { return (string)this["password"]; }
			set { this["password"] = value; }
		}

		[ConfigurationProperty("allowLdapTags", DefaultValue = false)]
		public bool AllowLdapTags
		{
			get { return (bool)this["allowLdapTags"]; }
			set { this["allowLdapTags"] = value; }
		}

		[ConfigurationProperty("sync")]
		public ADSyncConfiguration SyncConfig
		{
			get { return (ADSyncConfiguration)this["sync"]; }
		}

		public bool IsValid
		{
			get { return !string.IsNullOrEmpty(Path); }
		}

		/// <summary>
		/// Reads and saves the section in the common configuration file: the file that the "CommonConfigurationFile"
		/// application setting names, else the program's own.
		/// </summary>
		public class SectionHandler
		{
			private ADConfiguration current;

			public ADConfiguration Current
			{
				get { return current ?? (current = Read()); }
			}

			public ADConfiguration Read()
			{
				return (ADConfiguration)Open().GetSection(SectionName) ?? new ADConfiguration();
			}

			/// <summary>
			/// Changes the section and saves the file; with refresh, Current is read again.
			/// </summary>
			public void Save(Action<ADConfiguration> edit, bool refresh)
			{
				var configuration = Open();
				var section = (ADConfiguration)configuration.GetSection(SectionName);
				if (section == null)
				{
					section = new ADConfiguration();
					configuration.Sections.Add(SectionName, section);
				}
				edit(section);
				configuration.Save(ConfigurationSaveMode.Modified);
				if (refresh)
					Refresh();
			}

			public void Refresh()
			{
				current = null;
			}

			private static Configuration Open()
			{
				string file = ConfigHelper.CommonConfigurationFile;
				if (file != null)
				{
					var map = new ExeConfigurationFileMap { ExeConfigFilename = file };
					return ConfigurationManager.OpenMappedExeConfiguration(map, ConfigurationUserLevel.None);
				}
				if (HttpRuntime.AppDomainAppVirtualPath != null)
					return WebConfigurationManager.OpenWebConfiguration("~");
				return ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None);
			}
		}
	}

	/// <summary>
	/// How the directory is bound and its computers and organizational units are named.
	/// </summary>
	public class ADSyncConfiguration : ConfigurationElement
	{
		[ConfigurationProperty("authentication", DefaultValue = AuthenticationTypes.Secure)]
		public AuthenticationTypes Authentication
		{
			get { return (AuthenticationTypes)this["authentication"]; }
			set { this["authentication"] = value; }
		}

		[ConfigurationProperty("computersRDN", DefaultValue = "")]
		public string ComputersRDN
		{
			get { return (string)this["computersRDN"]; }
			set { this["computersRDN"] = value; }
		}

		[ConfigurationProperty("computerNameAttr", DefaultValue = "name")]
		public string ComputerNameAttr
		{
			get { return (string)this["computerNameAttr"]; }
			set { this["computerNameAttr"] = value; }
		}

		[ConfigurationProperty("ouNameAttr", DefaultValue = "name")]
		public string OUNameAttr
		{
			get { return (string)this["ouNameAttr"]; }
			set { this["ouNameAttr"] = value; }
		}

		[ConfigurationProperty("deferOnEdit", DefaultValue = false)]
		public bool DeferOnEdit
		{
			get { return (bool)this["deferOnEdit"]; }
			set { this["deferOnEdit"] = value; }
		}
	}
}
