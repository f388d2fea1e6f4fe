/*
 * Carries an upload's progress as a data contract: whether it already existed, the bytes written
 * so far, and its state.
 */
using System.Xml.Serialization;
using System.Runtime.Serialization;

namespace EvneNo.Services.Processing {
	[DataContract(Namespace = "http://evneno.example/Services/Import")]
	public class UploadInfo {
		[DataMember]
		public bool Existing { get; set; }
		[DataMember]
		public uint BytesWritten{ get; set; }
		[DataMember]
		public UploadState State { get; set; }
	}
}
