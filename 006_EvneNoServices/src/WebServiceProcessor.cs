using System;
using EvneNo.Server.Data.ServiceJobs;
using EvneNo.Services.Processing;

namespace EvneNo.Services
{
	#region WebServiceProcessor

	/// <summary>
	/// Runs the jobs the database gives the web services ("web"): the import of the finished uploads
	/// </summary>
	public class WebServiceProcessor : ServiceProcessor
	{
		public static readonly WebServiceProcessor Instance = new WebServiceProcessor();

		private WebServiceProcessor()
		{
			Initialize();
		}

		protected override string ServiceCode
		{
			get { return ServicesHelper.WebServiceCode; }
		}

		protected override IUploadConfig UploadConfig
		{
			get { return new Import.ImportConfig(Guid.Empty); }
		}

		protected override void HandleException(Exception ex, bool global)
		{
			ExceptionHelper.HandleApplicationError(ex);
		}
	}

	#endregion
}
