using System;
using System.Collections.Generic;
using System.IO;
using System.Net.Mail;
using System.Runtime.Serialization;
using System.Text;
using System.Configuration;
using EvneNo.Server.Data.Matches;
using EvneNo.Server.Data.Processing;

namespace EvneNo.Server.Data.Export
{
	[DataContract(Namespace = "http://www.evneno.com/Services/Console")]
	[KnownType(typeof(ActionNameDataProcessor))]
	[KnownType(typeof(FileOwnerDataProcessor))]
	[KnownType(typeof(MaskDataProcessor))]
	[KnownType(typeof(LocalTimeDataProcessor))]
	public class ExportConfig
	{
		public static string GetDateFormatForChart(string title)
		{
			if (title == null)
				title = string.Empty;
			else
				title = title.ToLower();

			if (title.Contains("by year"))
				return "yyyy";
			if (title.Contains("by month"))
				return "MMM-yy";
			if (title.Contains("by week"))
				return "dd-MMM-yy";
			if (title.Contains("by day"))
				return "dd-MMM-yy";
			
			return "dd-MMM-yy";
		}

		public ExportConfig()
		{
			ColumnsOrder = new List<int>();
			Processors = new List<IDataProcessor>();
			ColumnsConfig = new List<ExportColumnConfig>();
		}

		[DataMember]
		public string Title { get; set; }

		[DataMember]
		public OutputFormat Format { get; protected set; }

		[DataMember]
		public string OutputName { get; protected set; }

		[DataMember]
		public Dictionary<string, string> Mappings { get; protected set; }

		[DataMember]
		public List<int> ColumnsOrder { get; private set; }

		[DataMember]
		public List<ExportColumnConfig> ColumnsConfig { get; private set; }

		[DataMember]
		public string Sql { get; set; }

		[DataMember]
		public string SqlChart { get; set; }

		[DataMember]
		public ChartStyle ChartStyle { get; set; }

		public bool HasChartSql { get { return !string.IsNullOrEmpty(SqlChart) && (ChartStyle != ChartStyle.None); } }

		public bool HasGridSql { get { return !string.IsNullOrEmpty(Sql) && (ColumnsOrder.Count > 0); } }

		public bool HasTitle { get { return !string.IsNullOrEmpty(Title); } }

		[DataMember]
		public List<IDataProcessor> Processors { get; set; }

		public string MapField(string name)
		{
			string value;
			if (Mappings != null && Mappings.TryGetValue(name, out value))
				return value;

			return name;
		}

		public IExporter CreateExporter()
		{
			switch (Format)
			{
				case OutputFormat.None:
					return null;
				case OutputFormat.Excel:
					throw new NotImplementedException();
				case OutputFormat.CSV:
					return new CsvExporter();
				case OutputFormat.PDF:
					return new PdfExporter();
			}
			
			throw new ApplicationException("Unrecognized output format.");
		}		
		
		public string GetDateFormatForChart()
		{
			return GetDateFormatForChart(Title);
		}

		public string GetFileName(IExporter exporter)
		{
			return string.Format("{0}.{1}", OutputName, exporter.Extension);
		}

		public bool Export(Action<IExporter, MemoryStream> action)
		{
			var exporter = CreateExporter();
			if (exporter == null)
				return false;

			using (var stream = new NonCloseableStream())
			{
				try
				{
					exporter.Export(this, stream);
					stream.Position = 0;
					action(exporter, stream);
				}
				finally
				{
					stream.AllowClose = true;
				}
			}
			return true;
		}

		public bool SendByEmail(string recipients, string body)
		{
			return Export((exporter, stream) =>
				SendByEmail(exporter, stream, recipients, body));
		}

		public void SendByEmail(IExporter exporter, Stream stream, string recipients, string body)
		{			
			var smtpClient = new SmtpClient();

			bool enableSsl;
			if (bool.TryParse(ConfigurationManager.AppSettings["SmtpEnableSSL"], out enableSsl))
				smtpClient.EnableSsl = enableSsl;

			int timeoutInSeconds;
			if (!int.TryParse(ConfigurationManager.AppSettings["SmtpTimeout"], out timeoutInSeconds) || (timeoutInSeconds <= 0))
				timeoutInSeconds = 100;
			
			smtpClient.Timeout = timeoutInSeconds * 1000;

			// Mono's SmtpClient takes the host and sender from the config file, but not the pickup folder delivery
			var smtp = ConfigurationManager.GetSection("system.net/mailSettings/smtp") as System.Net.Configuration.SmtpSection;
			if (smtp != null && smtp.DeliveryMethod == SmtpDeliveryMethod.SpecifiedPickupDirectory)
			{
				smtpClient.DeliveryMethod = smtp.DeliveryMethod;
				smtpClient.PickupDirectoryLocation = smtp.SpecifiedPickupDirectory.PickupDirectoryLocation;
			}

			var mail = new MailMessage();
			
			mail.Subject = Title;
			mail.SubjectEncoding = Encoding.UTF8;

			mail.To.Add(recipients);
			mail.Body = body;
			mail.BodyEncoding = Encoding.UTF8;

			mail.Attachments.Add(new Attachment(stream, GetFileName(exporter), exporter.ContentType));
			smtpClient.Send(mail);
		}

		class NonCloseableStream : MemoryStream
		{
			public bool AllowClose { get; set; }
			
			public override void Close()
			{
				if (AllowClose)
					base.Close();
			}
		}
	}
}
