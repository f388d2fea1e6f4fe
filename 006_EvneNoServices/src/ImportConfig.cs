using System;
using System.IO;
using EvneNo.Config;
using EvneNo.Services.Processing;

namespace EvneNo.Services.Import
{
	#region ImportConfig

	/// <summary>
	/// Class: ImportConfig - an upload's file in the upload folder (the UploadFolder setting, shared with the server service)
	/// </summary>
	public class ImportConfig : IUploadConfig
	{
		/// <summary>
		/// Constructor
		/// </summary>
		public ImportConfig(Guid id)
		{
			Id = id;
		}

		public Guid Id { get; set; }

		public string FilePath
		{
			get { return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ConfigHelper.GetCommonAppSettingsValue("UploadFolder"), Id.ToString()); }
		}
	}

	#endregion
}
