#pragma warning disable 1591

namespace WhitelistCloud.WhitelistCloudService {
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(ConfigurationName="WhitelistCloudService.IWhitelistCloud")]
    public interface IWhitelistCloud {
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IWhitelistCloud/UserExited", ReplyAction="http://tempuri.org/IWhitelistCloud/UserExitedResponse")]
        void UserExited(bool Exited);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IWhitelistCloud/UserExited", ReplyAction="http://tempuri.org/IWhitelistCloud/UserExitedResponse")]
        System.Threading.Tasks.Task UserExitedAsync(bool Exited);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IWhitelistCloud/GetGUIProcessPath", ReplyAction="http://tempuri.org/IWhitelistCloud/GetGUIProcessPathResponse")]
        string GetGUIProcessPath(int processId);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IWhitelistCloud/GetGUIProcessPath", ReplyAction="http://tempuri.org/IWhitelistCloud/GetGUIProcessPathResponse")]
        System.Threading.Tasks.Task<string> GetGUIProcessPathAsync(int processId);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IWhitelistCloud/GetSHA256", ReplyAction="http://tempuri.org/IWhitelistCloud/GetSHA256Response")]
        string GetSHA256(string fileName);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IWhitelistCloud/GetSHA256", ReplyAction="http://tempuri.org/IWhitelistCloud/GetSHA256Response")]
        System.Threading.Tasks.Task<string> GetSHA256Async(string fileName);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IWhitelistCloud/CopyFile", ReplyAction="http://tempuri.org/IWhitelistCloud/CopyFileResponse")]
        void CopyFile(string Source, string Destination);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IWhitelistCloud/CopyFile", ReplyAction="http://tempuri.org/IWhitelistCloud/CopyFileResponse")]
        System.Threading.Tasks.Task CopyFileAsync(string Source, string Destination);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IWhitelistCloud/QuarantineFile", ReplyAction="http://tempuri.org/IWhitelistCloud/QuarantineFileResponse")]
        void QuarantineFile(string Source, string Destination);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IWhitelistCloud/QuarantineFile", ReplyAction="http://tempuri.org/IWhitelistCloud/QuarantineFileResponse")]
        System.Threading.Tasks.Task QuarantineFileAsync(string Source, string Destination);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IWhitelistCloud/Scan", ReplyAction="http://tempuri.org/IWhitelistCloud/ScanResponse")]
        WhitelistCloud.WhitelistCloudService.WhitelistItem[] Scan(int ScanType);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IWhitelistCloud/Scan", ReplyAction="http://tempuri.org/IWhitelistCloud/ScanResponse")]
        System.Threading.Tasks.Task<WhitelistCloud.WhitelistCloudService.WhitelistItem[]> ScanAsync(int ScanType);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IWhitelistCloud/CleanupWhitelist", ReplyAction="http://tempuri.org/IWhitelistCloud/CleanupWhitelistResponse")]
        void CleanupWhitelist();
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IWhitelistCloud/CleanupWhitelist", ReplyAction="http://tempuri.org/IWhitelistCloud/CleanupWhitelistResponse")]
        System.Threading.Tasks.Task CleanupWhitelistAsync();
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IWhitelistCloud/EnableWindowsFirewall", ReplyAction="http://tempuri.org/IWhitelistCloud/EnableWindowsFirewallResponse")]
        void EnableWindowsFirewall();
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IWhitelistCloud/EnableWindowsFirewall", ReplyAction="http://tempuri.org/IWhitelistCloud/EnableWindowsFirewallResponse")]
        System.Threading.Tasks.Task EnableWindowsFirewallAsync();
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IWhitelistCloud/CheckAddFirewallRule", ReplyAction="http://tempuri.org/IWhitelistCloud/CheckAddFirewallRuleResponse")]
        bool CheckAddFirewallRule(string processPath);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IWhitelistCloud/CheckAddFirewallRule", ReplyAction="http://tempuri.org/IWhitelistCloud/CheckAddFirewallRuleResponse")]
        System.Threading.Tasks.Task<bool> CheckAddFirewallRuleAsync(string processPath);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IWhitelistCloud/CheckRemoveFirewallRule", ReplyAction="http://tempuri.org/IWhitelistCloud/CheckRemoveFirewallRuleResponse")]
        bool CheckRemoveFirewallRule(string processPath);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IWhitelistCloud/CheckRemoveFirewallRule", ReplyAction="http://tempuri.org/IWhitelistCloud/CheckRemoveFirewallRuleResponse")]
        System.Threading.Tasks.Task<bool> CheckRemoveFirewallRuleAsync(string processPath);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IWhitelistCloud/ClearRules", ReplyAction="http://tempuri.org/IWhitelistCloud/ClearRulesResponse")]
        bool ClearRules();
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IWhitelistCloud/ClearRules", ReplyAction="http://tempuri.org/IWhitelistCloud/ClearRulesResponse")]
        System.Threading.Tasks.Task<bool> ClearRulesAsync();
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IWhitelistCloud/UpdateSettings", ReplyAction="http://tempuri.org/IWhitelistCloud/UpdateSettingsResponse")]
        bool UpdateSettings(string SettingString);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IWhitelistCloud/UpdateSettings", ReplyAction="http://tempuri.org/IWhitelistCloud/UpdateSettingsResponse")]
        System.Threading.Tasks.Task<bool> UpdateSettingsAsync(string SettingString);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IWhitelistCloud/IsValidWindowsSystemFile", ReplyAction="http://tempuri.org/IWhitelistCloud/IsValidWindowsSystemFileResponse")]
        bool IsValidWindowsSystemFile(string filePath);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IWhitelistCloud/IsValidWindowsSystemFile", ReplyAction="http://tempuri.org/IWhitelistCloud/IsValidWindowsSystemFileResponse")]
        System.Threading.Tasks.Task<bool> IsValidWindowsSystemFileAsync(string filePath);
    }
}

#pragma warning restore 1591
