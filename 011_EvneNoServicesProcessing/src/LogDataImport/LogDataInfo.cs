/*
 * Carries one log data upload's settings for DataContract serialization: flags, user, endpoint,
 * file format and a configuration string.
 */
using System;
using System.Runtime.Serialization;

namespace EvneNo.Services.Processing.LogDataImport
{
    [DataContract( Namespace="http://www.evneno.com/Services/Import" )]
    public class LogDataInfo
	{
		[DataMember]
		public uint Flags{ get; set; }
		[DataMember]
		public string User { get; set; }
		[DataMember]
		public string Endpoint { get; set; }
		[DataMember]
		public LogDataFileFormat Format { get; set; }
		[DataMember]
		public string Config { get; set; }
    }
}
