/*
 * A service job that emails an export built from an ExportConfig. The config, recipients and body
 * are serialized as data members so the job can be stored and run later. Process ignores the
 * processor and sends the export by mail.
 */
using System;
using System.Runtime.Serialization;
using System.Text;
using EvneNo.Server.Data.Export;

namespace EvneNo.Server.Data.ServiceJobs
{
    [DataContract(Name = "ExportReport", Namespace = "http://www.evneno.com")]
    public class ExportReportContract : ServiceJob
    {
        public ExportReportContract()
        {
        }

        public ExportReportContract(ExportConfig config)
        {
            // The config constructor rejects a null config. Only the parameterless constructor
            // leaves Config unset.
            if(config == null)
                throw new ArgumentNullException("config", "config is null.");

            Config = config;
        }

        [DataMember]
        public ExportConfig Config { get; private set; }

        [DataMember]
        public string MailRecipients { get; set; }

        [DataMember]
        public string MailBody { get; set; }

        public override JobTypes JobType
        {
            get { return JobTypes.ExportReport; }
        }

        public override void Process(IServiceProcessor processor)
        {
            Config.SendByEmail(MailRecipients, MailBody);
        }

        public override string Info
        {
            get
            {
                // Builds a summary such as "Weekly to: sales" when the config has a title, or "to:
                // sales" when it does not.
                var sb = new StringBuilder();
                if(Config.HasTitle)
                {
                    sb.Append(Config.Title);
                    sb.Append(" ");
                }
                sb.Append("to: ");
                sb.Append(MailRecipients);
                return sb.ToString();
            }
        }
    }
}
