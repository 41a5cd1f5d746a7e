using System.Collections.Generic;
using System.ServiceModel;

namespace WhitelistCloudService
{
    /// <summary>
    /// The service's WCF contract, which WhitelistCloudWCF implements. Its name, namespace (tempuri) and actions are
    /// those of the client's proxy contract IWhitelistCloud, whose calls it answers.
    /// </summary>
    [ServiceContract]
    public interface IWhitelistCloud
    {
        [OperationContract]
        void UserExited(bool Exited);

        [OperationContract]
        string GetGUIProcessPath(int processId);

        [OperationContract]
        string GetSHA256(string fileName);

        [OperationContract]
        void CopyFile(string Source, string Destination);

        [OperationContract]
        void QuarantineFile(string Source, string Destination);

        [OperationContract]
        List<WhitelistItem> Scan(int ScanType);

        [OperationContract]
        void CleanupWhitelist();

        [OperationContract]
        void EnableWindowsFirewall();

        [OperationContract]
        bool CheckAddFirewallRule(string processPath);

        [OperationContract]
        bool CheckRemoveFirewallRule(string processPath);

        [OperationContract]
        bool ClearRules();

        [OperationContract]
        bool UpdateSettings(string SettingString);

        [OperationContract]
        bool IsValidWindowsSystemFile(string filePath);
    }
}
