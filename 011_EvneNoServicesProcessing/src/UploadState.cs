using System.Runtime.Serialization;

namespace EvneNo.Services.Processing
{
    [DataContract(Namespace = "http://www.evneno.com/Services/Import")]
    public enum UploadState
    {
        /// <summary>
        /// The file is still in upload process. Immediately before this state, 
        /// the Service marked this upload for this state
        /// </summary>
        [EnumMember]
        Uploading,

        /// <summary>
        /// The file has uploaded. Service needs to find this upload and continue
        /// </summary>
        [EnumMember]
        Uploaded,
        
        /// <summary>
        /// For completion
        /// </summary>
        [EnumMember]
        Done,

        [EnumMember]
        Error,

        // the names the upload code uses for the states above
        None = Uploading,
        Processing = Uploaded,
        Imported = Done
    }
}
