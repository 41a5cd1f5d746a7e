/*
 * A data contract for one scanned file's record as returned by `Scan`. `Name` and `Namespace` must
 * match the service's contract, or the items will not deserialize. Each member takes its property
 * name as the element name. A member missing from a message keeps its default: null, zero, or
 * `DateTime.MinValue`.
 */
using System;
using System.Runtime.Serialization;

namespace WhitelistCloud.WhitelistCloudService
{
    /// <summary>
    /// The whitelist item that the service's Scan returns, as it travels on the wire (the data contract
    /// WhitelistCloudService.WhitelistItem of the service).
    /// </summary>
    [DataContract(Name = "WhitelistItem", Namespace = "http://schemas.datacontract.org/2004/07/WhitelistCloudService")]
    public partial class WhitelistItem
    {
        /// <summary>
        /// Renaming this property changes its wire name, so values sent under the old name would
        /// arrive as the default.
        /// </summary>
        [DataMember] public DateTime TimeStamp { get; set; }
        [DataMember] public int ValidFile { get; set; }
        [DataMember] public int TrustedFile { get; set; }
        [DataMember] public int SafeFile { get; set; }
        [DataMember] public string FileName { get; set; }
        [DataMember] public string FilePath { get; set; }
        [DataMember] public string FileHash { get; set; }
        [DataMember] public string FilePublisher { get; set; }
        /// <summary>
        /// Unsigned, so a negative size cannot be represented.
        /// </summary>
        [DataMember] public ulong FileSize { get; set; }
        [DataMember] public int SmartScreenResult { get; set; }
        /// <summary>
        /// A plain double with no range set here. The service alone determines its meaning and
        /// bounds.
        /// </summary>
        [DataMember] public double Algorithm1Probability { get; set; }
        [DataMember] public double Algorithm2Probability { get; set; }
        [DataMember] public double Algorithm3Probability { get; set; }
        /// <summary>
        /// This member is serialized exactly like the three probabilities above, as a plain double.
        /// </summary>
        [DataMember] public double VoodooAiComposite { get; set; }
        [DataMember] public string User { get; set; }
        [DataMember] public int UserManuallyAllowed { get; set; }
        [DataMember] public int UserFalsePositive { get; set; }
        [DataMember] public int MachineID { get; set; }
        [DataMember] public int ManualVerdict { get; set; }
        [DataMember] public DateTime ManualVerdictDate { get; set; }
        [DataMember] public string MalwareAnalyst { get; set; }
    }
}
