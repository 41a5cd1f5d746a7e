#pragma warning disable 1591

using System;
using System.ServiceModel;
using System.Threading.Tasks;

namespace WhitelistCloud.WhitelistCloudService
{
    /// <summary>
    /// The configuration name must match the contract attribute of the client endpoint in the app
    /// config. Renaming it here without changing the config leaves the channel factory unable to
    /// find its endpoint.
    /// </summary>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [ServiceContractAttribute(ConfigurationName = "WhitelistCloudService.IWhitelistCloud")]
    public interface IWhitelistCloud
    {
        /// <summary>
        /// Parameter names such as Exited, Source and Destination become element names in the
        /// request message. Renaming one breaks matching with the service even though C# callers
        /// still compile.
        /// </summary>
        [OperationContract(Action = "http://tempuri.org/IWhitelistCloud/UserExited", ReplyAction = "http://tempuri.org/IWhitelistCloud/UserExitedResponse")]
        void UserExited(bool Exited);

        /// <summary>
        /// This shares its Action and ReplyAction with UserExited, so WCF treats the pair as one
        /// wire operation. Every async twin in this interface must keep exactly the same two
        /// strings as its synchronous method.
        /// </summary>
        [OperationContract(Action = "http://tempuri.org/IWhitelistCloud/UserExited", ReplyAction = "http://tempuri.org/IWhitelistCloud/UserExitedResponse")]
        Task UserExitedAsync(bool Exited);

        [OperationContract(Action = "http://tempuri.org/IWhitelistCloud/GetGUIProcessPath", ReplyAction = "http://tempuri.org/IWhitelistCloud/GetGUIProcessPathResponse")]
        string GetGUIProcessPath(int processId);

        [OperationContract(Action = "http://tempuri.org/IWhitelistCloud/GetGUIProcessPath", ReplyAction = "http://tempuri.org/IWhitelistCloud/GetGUIProcessPathResponse")]
        Task<string> GetGUIProcessPathAsync(int processId);

        [OperationContract(Action = "http://tempuri.org/IWhitelistCloud/GetSHA256", ReplyAction = "http://tempuri.org/IWhitelistCloud/GetSHA256Response")]
        string GetSHA256(string fileName);
    
        [OperationContract(Action = "http://tempuri.org/IWhitelistCloud/GetSHA256", ReplyAction = "http://tempuri.org/IWhitelistCloud/GetSHA256Response")]
        Task<string> GetSHA256Async(string fileName);

        /// <summary>
        /// Each void operation still declares a ReplyAction, so it is request-reply rather than
        /// one-way. The call waits for the service to answer, and a service fault surfaces as an
        /// exception instead of being dropped.
        /// </summary>
        [OperationContract(Action = "http://tempuri.org/IWhitelistCloud/CopyFile", ReplyAction = "http://tempuri.org/IWhitelistCloud/CopyFileResponse")]
        void CopyFile(string Source, string Destination);

        [OperationContract(Action = "http://tempuri.org/IWhitelistCloud/CopyFile", ReplyAction = "http://tempuri.org/IWhitelistCloud/CopyFileResponse")]
        Task CopyFileAsync(string Source, string Destination);

        [OperationContract(Action = "http://tempuri.org/IWhitelistCloud/QuarantineFile", ReplyAction = "http://tempuri.org/IWhitelistCloud/QuarantineFileResponse")]
        void QuarantineFile(string Source, string Destination);

        [OperationContract(Action = "http://tempuri.org/IWhitelistCloud/QuarantineFile", ReplyAction = "http://tempuri.org/IWhitelistCloud/QuarantineFileResponse")]
        Task QuarantineFileAsync(string Source, string Destination);

        /// <summary>
        /// ScanType travels as a plain int and the contract sets no range, so the service alone
        /// decides which values are valid.
        /// </summary>
        [OperationContract(Action = "http://tempuri.org/IWhitelistCloud/Scan", ReplyAction = "http://tempuri.org/IWhitelistCloud/ScanResponse")]
        WhitelistItem[ ] Scan(int ScanType);

        [OperationContract(Action = "http://tempuri.org/IWhitelistCloud/Scan", ReplyAction = "http://tempuri.org/IWhitelistCloud/ScanResponse")]
        Task<WhitelistItem[]> ScanAsync(int ScanType);

        [OperationContract(Action = "http://tempuri.org/IWhitelistCloud/CleanupWhitelist", ReplyAction = "http://tempuri.org/IWhitelistCloud/CleanupWhitelistResponse")]
        void CleanupWhitelist();

        [OperationContract(Action = "http://tempuri.org/IWhitelistCloud/CleanupWhitelist", ReplyAction = "http://tempuri.org/IWhitelistCloud/CleanupWhitelistResponse")]
        Task CleanupWhitelistAsync();

        [OperationContract(Action = "http://tempuri.org/IWhitelistCloud/EnableWindowsFirewall", ReplyAction = "http://tempuri.org/IWhitelistCloud/EnableWindowsFirewallResponse")]
        void EnableWindowsFirewall();

        [OperationContract(Action = "http://tempuri.org/IWhitelistCloud/EnableWindowsFirewall", ReplyAction = "http://tempuri.org/IWhitelistCloud/EnableWindowsFirewallResponse")]
        Task EnableWindowsFirewallAsync();

        [OperationContract(Action = "http://tempuri.org/IWhitelistCloud/CheckAddFirewallRule", ReplyAction = "http://tempuri.org/IWhitelistCloud/CheckAddFirewallRuleResponse")]
        bool CheckAddFirewallRule(string processPath);

        [OperationContract(Action = "http://tempuri.org/IWhitelistCloud/CheckAddFirewallRule", ReplyAction = "http://tempuri.org/IWhitelistCloud/CheckAddFirewallRuleResponse")]
        Task<bool> CheckAddFirewallRuleAsync(string processPath);

        [OperationContract(Action = "http://tempuri.org/IWhitelistCloud/CheckRemoveFirewallRule", ReplyAction = "http://tempuri.org/IWhitelistCloud/CheckRemoveFirewallRuleResponse")]
        bool CheckRemoveFirewallRule(string processPath);

        [OperationContract(Action = "http://tempuri.org/IWhitelistCloud/CheckRemoveFirewallRule", ReplyAction = "http://tempuri.org/IWhitelistCloud/CheckRemoveFirewallRuleResponse")]
        Task<bool> CheckRemoveFirewallRuleAsync(string processPath);

        [OperationContract(Action = "http://tempuri.org/IWhitelistCloud/ClearRules", ReplyAction = "http://tempuri.org/IWhitelistCloud/ClearRulesResponse")]
        bool ClearRules();

        [OperationContract(Action = "http://tempuri.org/IWhitelistCloud/ClearRules", ReplyAction = "http://tempuri.org/IWhitelistCloud/ClearRulesResponse")]
        Task<bool> ClearRulesAsync();

        [OperationContract(Action = "http://tempuri.org/IWhitelistCloud/UpdateSettings", ReplyAction = "http://tempuri.org/IWhitelistCloud/UpdateSettingsResponse")]
        bool UpdateSettings(string SettingString);

        [OperationContract(Action = "http://tempuri.org/IWhitelistCloud/UpdateSettings", ReplyAction = "http://tempuri.org/IWhitelistCloud/UpdateSettingsResponse")]
        Task<bool> UpdateSettingsAsync(string SettingString);

        [OperationContract(Action = "http://tempuri.org/IWhitelistCloud/IsValidWindowsSystemFile", ReplyAction = "http://tempuri.org/IWhitelistCloud/IsValidWindowsSystemFileResponse")]
        bool IsValidWindowsSystemFile(string filePath);

        [OperationContract(Action = "http://tempuri.org/IWhitelistCloud/IsValidWindowsSystemFile", ReplyAction = "http://tempuri.org/IWhitelistCloud/IsValidWindowsSystemFileResponse")]
        Task<bool> IsValidWindowsSystemFileAsync(string filePath);
    }
}

#pragma warning restore 1591
