/*
 * A client proxy for the `IWhitelistCloud` service contract. Each member forwards to `Channel`,
 * the channel that `ClientBase` builds from the chosen endpoint, and adds no logic of its own.
 * Synchronous members block until the service replies. Async members return the channel's `Task`
 * as it stands.
 */
using System.ServiceModel;
using System.ServiceModel.Channels;
using System.Threading.Tasks;

namespace WhitelistCloud.WhitelistCloudService
{
    /// <summary>
    /// The proxy of the service's IWhitelistCloud contract. Its endpoint is the client endpoint of the
    /// contract "WhitelistCloudService.IWhitelistCloud" in the program's App.config.
    /// </summary>
    public partial class WhitelistCloudClient : ClientBase<IWhitelistCloud>, IWhitelistCloud
    {
        /// <summary>
        /// Reads the endpoint from configuration. The config must hold exactly one client endpoint
        /// for this contract, or construction throws.
        /// </summary>
        public WhitelistCloudClient() { }

        /// <summary>
        /// Selects a named client endpoint, which is needed when configuration holds more than one
        /// for this contract.
        /// </summary>
        public WhitelistCloudClient(string endpointConfigurationName) : base(endpointConfigurationName) { }

        /// <summary>
        /// Binding and address come from code, so no configuration endpoint is needed. The contract
        /// is still `IWhitelistCloud`.
        /// </summary>
        public WhitelistCloudClient(Binding binding, EndpointAddress remoteAddress) : base(binding, remoteAddress) { }

        /// <summary>
        /// After a communication exception the channel is faulted. Later calls through the same
        /// proxy then fail until a new client is created.
        /// </summary>
        public void UserExited(bool Exited) => Channel.UserExited(Exited);
        public Task UserExitedAsync(bool Exited) => Channel.UserExitedAsync(Exited);
        public string GetGUIProcessPath(int processId) => Channel.GetGUIProcessPath(processId);
        public Task<string> GetGUIProcessPathAsync(int processId) => Channel.GetGUIProcessPathAsync(processId);
        public string GetSHA256(string fileName) => Channel.GetSHA256(fileName);
        public Task<string> GetSHA256Async(string fileName) => Channel.GetSHA256Async(fileName);
        public void CopyFile(string Source, string Destination) => Channel.CopyFile(Source, Destination);
        public Task CopyFileAsync(string Source, string Destination) => Channel.CopyFileAsync(Source, Destination);
        public void QuarantineFile(string Source, string Destination) => Channel.QuarantineFile(Source, Destination);
        public Task QuarantineFileAsync(string Source, string Destination) => Channel.QuarantineFileAsync(Source, Destination);
        /// <summary>
        /// `ScanType` is passed through unchecked. The service alone decides which values are
        /// valid.
        /// </summary>
        public WhitelistItem[] Scan(int ScanType) => Channel.Scan(ScanType);
        public Task<WhitelistItem[]> ScanAsync(int ScanType) => Channel.ScanAsync(ScanType);
        public void CleanupWhitelist() => Channel.CleanupWhitelist();
        public Task CleanupWhitelistAsync() => Channel.CleanupWhitelistAsync();
        public void EnableWindowsFirewall() => Channel.EnableWindowsFirewall();
        public Task EnableWindowsFirewallAsync() => Channel.EnableWindowsFirewallAsync();
        public bool CheckAddFirewallRule(string processPath) => Channel.CheckAddFirewallRule(processPath);
        public Task<bool> CheckAddFirewallRuleAsync(string processPath) => Channel.CheckAddFirewallRuleAsync(processPath);
        public bool CheckRemoveFirewallRule(string processPath) => Channel.CheckRemoveFirewallRule(processPath);
        public Task<bool> CheckRemoveFirewallRuleAsync(string processPath) => Channel.CheckRemoveFirewallRuleAsync(processPath);
        public bool ClearRules() => Channel.ClearRules();
        public Task<bool> ClearRulesAsync() => Channel.ClearRulesAsync();
        /// <summary>
        /// The bool reply is returned to the caller as it stands.
        /// </summary>
        public bool UpdateSettings(string SettingString) => Channel.UpdateSettings(SettingString);
        public Task<bool> UpdateSettingsAsync(string SettingString) => Channel.UpdateSettingsAsync(SettingString);
        public bool IsValidWindowsSystemFile(string filePath) => Channel.IsValidWindowsSystemFile(filePath);
        public Task<bool> IsValidWindowsSystemFileAsync(string filePath) => Channel.IsValidWindowsSystemFileAsync(filePath);
    }
}
