/*
 * Runs as one shared WCF service instance that scans running processes or configured folders for
 * executables, decides whether each one is safe, and adds an outbound firewall rule for each
 * unsafe one. Each candidate is hashed, its signature is read and it is matched against the local
 * whitelist. Unknown files are then looked up in a SQL table by hash and size; if no row is found,
 * the file is uploaded to an analysis URL and the table is polled for a verdict for up to 300
 * seconds. Verdicts are stored through WhitelistPolicy.RegisterWhitelistItem, and rules are
 * removed for files found safe or no longer present. Settings and flags are static WhitelistPolicy
 * and AgentSettings state, which remote calls such as UpdateSettings change between scans.
 */
using NetFwTypeLib;
using Newtonsoft.Json.Linq;
using ProcessHelper;
using ProcessHelper.Native.Extensions;
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Security;
using System.Security.Cryptography.X509Certificates;
using System.Security.Permissions;
using System.ServiceModel;
using System.ServiceProcess;
using System.Text;
using System.Threading;
using WhitelistCloud;


namespace WhitelistCloudService
{
    [ServiceBehavior(ConcurrencyMode = ConcurrencyMode.Reentrant, InstanceContextMode = InstanceContextMode.Single)]
    public partial class WhitelistCloudWCF : IWhitelistCloud, IDisposable
    {
        /// <summary>
        /// Set by the first Dispose call so that later calls return at once; the class holds
        /// nothing else to release.
        /// </summary>
        private bool disposed;

        #region Remote Control WCF communication
        /// <summary>
        /// Empty because every piece of state the service uses is static on WhitelistPolicy or
        /// AgentSettings, so the single instance needs no setup.
        /// </summary>
        public WhitelistCloudWCF()
        {
        }
        
        void IWhitelistCloud.UserExited(bool Exited)
        {
            // Only stores the flag in shared policy state for other code to read.
            WhitelistPolicy.HasUserExited = Exited;
        }

        [EnvironmentPermission(SecurityAction.Demand, Unrestricted = true)]
        public bool UpdateSettings(string SettingString)
        {
            // Null or empty input changes no setting and reports false to the caller.
            if (string.IsNullOrEmpty(SettingString))
                return false;

            // Expected form is "enabled|lastBlockedPath"; for example "true|c:\apps\x.exe" sets
            // IsEnabled to true and LastBlockedPath to c:\apps\x.exe, and any fields after the
            // second are ignored.
            string[] settings = SettingString.Split('|');

            // Convert.ToBoolean accepts only "true" or "false" (any case, surrounding spaces
            // allowed); other text throws FormatException, which is not caught here and reaches
            // the WCF caller.
            if (settings.Length > 0)
                WhitelistPolicy.IsEnabled = Convert.ToBoolean(settings[0]);

            // Input without a '|' leaves LastBlockedPath as it was.
            if (settings.Length > 1)
                WhitelistPolicy.LastBlockedPath = settings[1];

            return true;
        }
        #endregion
        #region Windows Security
        [EnvironmentPermission(SecurityAction.Demand, Unrestricted = true)]
        void IWhitelistCloud.EnableWindowsFirewall()
        {
            // When the MpsSvc service is stopped, missing or unreadable, the firewall profile is
            // left untouched.
            if (IsWindowsFirewallRunning() == false)
                return;

            // Late-binds the firewall manager COM object by its ProgID and casts it to the
            // NetFwTypeLib interface.
            INetFwMgr firewallManager = (INetFwMgr)Microsoft.VisualBasic.Interaction.CreateObject("HNetCfg.FwMgr");

            bool firewallEnabled = firewallManager.LocalPolicy.CurrentProfile.FirewallEnabled;

            // Turns the firewall on for the current profile; a COM failure here is not caught and
            // reaches the caller.
            firewallManager.LocalPolicy.CurrentProfile.FirewallEnabled = true;
        }

        /// <summary>
        /// Counts only the Running status as running, so states such as StartPending give false;
        /// any exception, for example when the service is not installed, also gives false.
        /// </summary>
        private bool IsWindowsFirewallRunning()
        {
            bool isRunning;

            try
            {
                using (var serviceController = new ServiceController("MpsSvc"))
                {
                    if (serviceController.Status == ServiceControllerStatus.Running)
                    {
                        DeveloperLog.LogInfo("Windows Firewall is Enabled");
                        isRunning = true;
                    }
                    else
                    {
                        DeveloperLog.LogInfo("Windows firewall is not running");
                        isRunning = false;
                    }
                }
            }
            catch (Exception)
            {
                DeveloperLog.LogInfo("Could not find Windows Firewall ");
                isRunning = false;
            }

            return isRunning;
        }
        [EnvironmentPermission(SecurityAction.Demand, Unrestricted = true)]
        bool IWhitelistCloud.CheckAddFirewallRule(string processPath)
        {
            // Adds the rule in the outbound mode taken from AgentSettings and returns the helper's
            // result unchanged.
            return FirewallRules.AddFirewallRule(processPath, AgentSettings.FirewallModeOutbound);
            
        }

        [EnvironmentPermission(SecurityAction.Demand, Unrestricted = true)]
        bool IWhitelistCloud.CheckRemoveFirewallRule(string processPath)
        {
            // Removal goes through the Firewall class rather than FirewallRules, the class that
            // adds the rules.
            return Firewall.CheckRemoveFirewallRule(processPath);
        }

        [EnvironmentPermission(SecurityAction.Demand, Unrestricted = true)]
        bool IWhitelistCloud.ClearRules()
        {
            return FirewallRules.RemoveAllRules();
        }
        #endregion
        #region File Operations
        void IWhitelistCloud.CopyFile(string Source, string Destination)
        {
            try
            {
                // File.Copy is called without overwrite, so an existing Destination makes it fail;
                // failures are only logged and the caller gets no signal.
                File.Copy(Source, Destination);
            }
            catch (Exception expn)
            {
                DeveloperLog.LogError("copy issues for file " + Source + " with message: " + expn.Message + " and stack: " + expn.StackTrace);
            }
        }

        void IWhitelistCloud.QuarantineFile(string Source, string Destination)
        {
            try
            {
                // File.Move removes Source once it succeeds and fails if Destination exists; as
                // with CopyFile, errors are only logged.
                File.Move(Source, Destination);
            }
            catch (Exception expn)
            {
                DeveloperLog.LogError("quarantine issues for file " + Source + " with message: " + expn.Message + " and stack: " + expn.StackTrace);
            }
        }
        #endregion
        #region Whitelisting logic and configuration
        [EnvironmentPermission(SecurityAction.Demand, Unrestricted = true)]
        List<WhitelistItem> IWhitelistCloud.Scan(int ScanType)
        {
            // Type 1 scans running processes, type 2 scans the configured search roots, and any
            // other value does nothing.
            switch (ScanType)
            {
                case 1:
                    ScanRunningProcesses();
                    break;
                case 2:
                    ScanSearchRoots();
                    break;
                default:
                    break;
            }

            // Results are not returned; callers see the scan's effect only in whitelist storage
            // and firewall rules.
            return null;
        }

        /// <summary>
        /// Evaluates every process in a snapshot, then prunes stale whitelist entries and then
        /// stale firewall rules, so the cleanup sees the entries the scan has just registered.
        /// </summary>
        [EnvironmentPermission(SecurityAction.Demand, Unrestricted = true)]
        private void ScanRunningProcesses()
        {
            Process[] processes = Process.GetProcesses();

            //loop through all processes, regardless of anything
            for (int i = 0; i < processes.Length; i++)
            {
                var process = processes[i];
                // Name and path are passed as delegates so they are read inside EvaluateProcess's
                // try block; a process that exits or denies access mid-scan throws there and is
                // logged instead of ending the loop. Declaring process inside the loop gives each
                // lambda its own copy.
                EvaluateProcess(() => process.ProcessName, () => GetExecutablePath(process), process.Id);
            }

            //whitelist cleanup option
            CleanupWhitelist();

            Firewall.CleanupFirewallRules();
        }

        /// <summary>Evaluates one process as Scan(1) does each running one: blocks it when it is not whitelisted and the cloud finds it unsafe.</summary>
        internal void EvaluateProcess(Func<string> getProcessName, Func<string> getExecutablePath, int processId)
        {
            // Start as null or zero so that the catch block's log line shows whatever was gathered
            // before a failure.
            string processPath = null;
            string userName = null;
            string fileHash = null;
            string processName = null;
            long fileSize = 0;

            try
            {
                processName = getProcessName();

                // Paths from GetExecutablePath are lower case, which the lower-case shadow-copy
                // prefix checks below rely on.
                processPath = SanitizePath(getExecutablePath());

                // System is skipped only at process id 4 and Idle only at id 0; a process with
                // either name but another id goes on to the checks below without the shadow-copy
                // test.
                if (processName.ToLower() == "system" || processName.ToLower() == "idle")
                {
                    // Skip System and Idle processes from being evaluated
                    if ((processName.ToLower() == "system" && processId == 4) || (processName.ToLower() == "idle" && processId == 0))
                        return;
                }
                else if (processPath.StartsWith(@"\device\harddiskvolumeshadowcopy"))
                    return; 

                // Only files that exist on disk are evaluated; the "system" and "noaccess" values
                // that GetExecutablePath returns on failure fail this test and return here.
                if (File.Exists(processPath))
                {
                    fileHash = Crypto.GetSHA256(processPath);
                    userName = GetSignatureInfo(processPath, false);
                    fileSize = new FileInfo(processPath).Length;
                }
                else
                {
                    return;
                }

                bool whitelisted = false;

                // The sequence is turned into a list before the loop, so the loop runs over a
                // fixed set of entries while matching entries are edited.
                foreach (var item in WhitelistPolicy.Storage.GetAllWhitelistItems().ToList())
                {
                    // The name must match first; the ?? "" fallbacks make two nulls count as
                    // equal.
                    if ((processName ?? "") == (item.FileName ?? ""))
                    {
                        if ((processPath ?? "") == (item.FilePath ?? "") && (fileHash ?? "") == (item.FileHash ?? ""))
                        {
                            whitelisted = true;
                        }
                        else if ((processPath.Substring(1) ?? "") == (item.FilePath ?? "") && (fileHash ?? "") == (item.FileHash ?? ""))
                        {
                            item.FileName = processName;
                            item.FilePath = processPath;
                            item.FileHash = fileHash;
                            whitelisted = true;
                        }
                    }
                    else if (processPath.StartsWith(@"\device\harddiskvolumeshadowcopy"))
                    {
                        whitelisted = true;
                    }
                }

                // Every condition must hold before the cloud is asked: not whitelisted, a name not
                // starting with \Windows, no shadow-copy path, a computed hash, a working internet
                // connection, an extension on the blocked-suffix list, and a size above zero and
                // below MaxFileSizeBytes. The conditions short-circuit in this order, so the
                // network probe runs only for files that pass the checks before it.
                if (whitelisted == false && !processName.StartsWith(@"\Windows") && 
                    !processPath.StartsWith(@"\device\harddiskvolumeshadowcopy") && 
                    !string.IsNullOrEmpty(fileHash) == true && 
                    this.CheckInternetAccess(3000) && 
                    WhitelistPolicy.HasBlockedSuffix(Path.GetExtension(processPath).ToLower()) &&
                    fileSize > 0 && fileSize < WhitelistPolicy.MaxFileSizeBytes)
                {
                    // Builds a candidate with zeroed verdict fields and the current user; it is
                    // disposed in the finally block whatever happens.
                    WhitelistItem item = new WhitelistItem(DateTime.Now, 0, 0, 0, processName, processPath, fileHash, userName, (ulong)fileSize, 0, 0.0, 0.0, 0.0, 0.0, WhitelistPolicy.CurrentUserName, 0, 0, 0, 0, default(DateTime), null);

                    try
                    {
                        // With policy disabled the verdict is still looked up and registered, but
                        // no rule is added.
                        if (!WhitelistPolicy.Storage.DoesWhitelistItemExist(item))
                        {
                            bool safeFile = ValidateWhitelistItem(item);
                            if (WhitelistPolicy.IsEnabled && safeFile == false)
                                FirewallRules.AddFirewallRule(item.FilePath, AgentSettings.FirewallModeOutbound);
                        }
                    }
                    finally
                    {
                        if (item != null)
                            item.Dispose();
                    }
                }
            }
            catch (Exception expn)
            {
                // A failure for one process is logged and swallowed, so the caller's loop
                // continues with the next process.
                DeveloperLog.LogError("System process issue retrieving path with error: " + expn.Message + " and stack: " + expn.StackTrace + "at path: " + processPath + " with size: " + fileSize.ToString());
            }
        }

        /// <summary>
        /// Walks every configured root recursively and runs each executable found through the same
        /// existence, validation and blocking steps as a process scan, without the local name and
        /// path match.
        /// </summary>
        private void ScanSearchRoots()
        {
            string[] searchDirectories = WhitelistPolicy.SearchRoots;

            for (int i = 0; i < searchDirectories.Length; i++)
            {
                string folder = searchDirectories[i];

                try
                {
                    // Files are enumerated lazily, so an unreadable subdirectory throws from the
                    // foreach itself; the outer catch then abandons the rest of that root and the
                    // loop moves to the next root.
                    foreach (string file in Directory.EnumerateFiles(folder, "*.*", SearchOption.AllDirectories))
                    {
                        try
                        {
                            // The later HasBlockedSuffix call sees the same extension, so ".exe"
                            // must be on the blocked list for any file here to be checked.
                            if (Path.GetExtension(file.ToLower()) == ".exe")
                            {
                                DeveloperLog.LogInfo(file);

                                // Files larger than MaxFileSizeBytes or empty are skipped before
                                // any network call is made.
                                long fileSize = new FileInfo(file).Length;

                                if (CheckInternetAccess(3000) &&
                                    WhitelistPolicy.HasBlockedSuffix(Path.GetExtension(file).ToLower()) &&
                                    fileSize > 0 && fileSize < WhitelistPolicy.MaxFileSizeBytes)
                                {

                                    // Hash and signature string are computed directly in the
                                    // constructor arguments.
                                    WhitelistItem item = new WhitelistItem(DateTime.Now, 0, 0, 0, Path.GetFileName(file), file, Crypto.GetSHA256(file), GetSignatureInfo(file, false), (ulong)fileSize, 0, 0.0, 0.0, 0.0, 0.0, WhitelistPolicy.CurrentUserName, 0, 0, 0, 0, default(DateTime), null);
                                    
                                    try
                                    {
                                        // Files already in whitelist storage are not sent for
                                        // validation again.
                                        if (!WhitelistPolicy.Storage.DoesWhitelistItemExist(item))
                                        {
                                            bool safeFile = ValidateWhitelistItem(item);
                                            // The verdict is logged for every file that is
                                            // checked, whether it turns out safe or not.
                                            DeveloperLog.LogInfo(file + " was cloud checked with result: " + safeFile.ToString());

                                            // Only a false verdict, and only while policy is
                                            // enabled, leads to a firewall rule.
                                            if (WhitelistPolicy.IsEnabled && safeFile == false)
                                                FirewallRules.AddFirewallRule(item.FilePath, AgentSettings.FirewallModeOutbound);
                                        }
                                    }
                                    finally
                                    {
                                        if (item != null)
                                            item.Dispose();
                                    }
                                }
                            }
                        }
                        catch (Exception) { }
                    }
                }
                catch (Exception) { }
            }
        }
        #endregion
        #region Whitelisting logic
        /// <summary>
        /// Returns whether the file is safe and records the verdict locally. The paths are taken in
        /// order: a Windows system file registers as safe at once; a row found by hash and size is
        /// copied into the whitelist; when no row is found, the file is uploaded and the table is
        /// polled. Any exception makes the result false.
        /// </summary>
        internal bool ValidateWhitelistItem(WhitelistItem whitelistItem)
        {
            bool returnValue;

            try
            {
                // Both a trusted signature under the system drive root and a plain path prefix of
                // \windows count; the entry is registered with publisher "\Windows" and -1 scores.
                if (IsValidWindowsSystemFile(whitelistItem.FilePath) || whitelistItem.FilePath.StartsWith(@"\windows"))
                {
                    //add safe Windows item to whitelist
                    WhitelistPolicy.RegisterWhitelistItem(new WhitelistItem(DateTime.Now, 1, 0, 1, whitelistItem.FileName, whitelistItem.FilePath, whitelistItem.FileHash, @"\Windows", whitelistItem.FileSize, -1, -1, -1, -1, -1, WhitelistPolicy.CurrentUserName, 0, 0, 0, 0, default(DateTime), null));
                    return true;
                }

                // The row that was found is disposed once its values are copied into the new
                // entry.
                using (WhitelistItem item = GetWhitelistItem(whitelistItem.FileHash, (long)whitelistItem.FileSize))
                {
                    if (item == null)
                    {
                        // An oversized file gets false without being uploaded.
                        if ((decimal)whitelistItem.FileSize > WhitelistPolicy.MaxFileSizeBytes)
                        {
                            //too big to process online
                            returnValue = false;
                        }
                        else if (CheckFileListForMatch(whitelistItem.FilePath, whitelistItem.FileHash) == true)
                        {
                            //check to see if the whitelist item exists on server, for as long as the upload may take (300 s)
                            returnValue = false;
                            // Polls once a second for at most 300 tries, about five minutes, and
                            // blocks the calling thread meanwhile; if no row appears, the result
                            // stays false.
                            for (int attempt = 0; attempt < 300; attempt++)
                            {
                                using (WhitelistItem result = GetWhitelistItem(whitelistItem.FileHash, (long)whitelistItem.FileSize))
                                {
                                    if (result != null)
                                    {
                                        // Combines the server's verdict and scores with the local
                                        // file name and path; the user flags come from the server
                                        // row.
                                        WhitelistPolicy.RegisterWhitelistItem(new WhitelistItem(DateTime.Now, result.ValidFile, result.TrustedFile, result.SafeFile, whitelistItem.FileName, whitelistItem.FilePath, result.FileHash, result.FilePublisher, result.FileSize, result.SmartScreenResult, result.Algorithm1Probability, result.Algorithm2Probability, result.Algorithm3Probability, result.VoodooAiComposite, WhitelistPolicy.CurrentUserName, result.UserManuallyAllowed, result.UserFalsePositive, result.MachineID, result.ManualVerdict, result.ManualVerdictDate, result.MalwareAnalyst));

                                        // Convert.ToInt32(true) is 1, so the rule is removed when
                                        // SafeFile is 1 or when the file no longer exists.
                                        if (!File.Exists(whitelistItem.FilePath) || result.SafeFile == Convert.ToInt32(true))
                                        {
                                            Firewall.CheckRemoveFirewallRule(whitelistItem.FilePath);
                                        }

                                        // Any nonzero SafeFile gives true; for example 0 gives
                                        // false, and the caller may then add a rule.
                                        returnValue = Convert.ToBoolean(result.SafeFile);
                                        break;
                                    }
                                    else
                                    {
                                        Thread.Sleep(1000);
                                    }
                                }
                            }
                        }
                        else
                        {
                            // Reached when the upload fails or returns a different hash; the table
                            // is not polled.
                            returnValue = false;
                        }
                    }
                    else
                    {
                        //store to local
                        WhitelistPolicy.RegisterWhitelistItem(new WhitelistItem(DateTime.Now, item.ValidFile, item.TrustedFile, item.SafeFile, whitelistItem.FileName, whitelistItem.FilePath, item.FileHash, item.FilePublisher, item.FileSize, item.SmartScreenResult, item.Algorithm1Probability, item.Algorithm2Probability, item.Algorithm3Probability, item.VoodooAiComposite, WhitelistPolicy.CurrentUserName, whitelistItem.UserManuallyAllowed, whitelistItem.UserFalsePositive, item.MachineID, item.ManualVerdict, item.ManualVerdictDate, item.MalwareAnalyst));

                        // The entry just registered keeps UserManuallyAllowed and
                        // UserFalsePositive from the local candidate, unlike the polling branch,
                        // which takes them from the server row.
                        if (!File.Exists(whitelistItem.FilePath) || item.SafeFile == Convert.ToInt32(true))
                        {
                            Firewall.CheckRemoveFirewallRule(whitelistItem.FilePath);
                        }

                        returnValue = Convert.ToBoolean(item.SafeFile);
                    }
                }
            }
            catch (Exception expn)
            {
                // Any exception during validation is logged and the file is reported unsafe.
                DeveloperLog.LogError("PING Cloud Processing Issue: " + expn.Message + " : " + expn.StackTrace);
                returnValue = false;
            }

            return returnValue;
        }

        /// <summary>
        /// Uploads the file to the analysis URL and reports true only when the "Hash" field of the
        /// JSON reply equals the local hash exactly. The comparison is case-sensitive, so both
        /// hashes must use the same letter case. A missing URL gives false; a reply without "Hash"
        /// makes ToString throw on null, which the catch turns into false.
        /// </summary>
        private bool CheckFileListForMatch(string filePath, string fileHash)
        {
            try
            {
                string postURL = ReturnAnalysisURL();

                if (string.IsNullOrEmpty(postURL))
                {
                    return false;
                }

                // 300000 is passed in the same position where CheckInternetAccess passes its
                // timeout.
                using (MyWebClient client = new MyWebClient(300000))
                {
                    byte[] response = client.UploadFile(new System.Uri(postURL), filePath);

                    string jsonResult = Encoding.UTF8.GetString(response);
                    string resultHash = JObject.Parse(jsonResult)["Hash"].ToString();

                    if (fileHash.Equals(resultHash))
                    {
                        return true;
                    }
                    else
                    {
                        return false;
                    }
                }
            }
            catch (Exception expn)
            {
                DeveloperLog.LogError("FileList cloud communication issue: " + filePath + Environment.NewLine + expn.Message + " : " + expn.StackTrace);
                return false;
            }
        }

        /// <summary>
        /// Returns the first row that matches both hash and size, or null. Connection and read
        /// errors also give null, so ValidateWhitelistItem cannot tell them from a file the table
        /// does not know and goes on to the upload path.
        /// </summary>
        private WhitelistItem GetWhitelistItem(string FileHash, long FileSize)
        {
            WhitelistItem returnValue = null;

            try
            {
                using (SqlConnection conn = new SqlConnection(WhitelistPolicy.DatabaseConnectionString))
                {
                    // Hash and size go in as parameters, while the table name is concatenated from
                    // policy settings.
                    using (SqlCommand sqlCmd = new SqlCommand("SELECT * FROM " + WhitelistPolicy.WhitelistTableName + " WHERE FileHash = @FileHash AND FileSize = @FileSize", conn))
                    {
                        sqlCmd.Connection = conn;

                        conn.Open();
                        sqlCmd.Parameters.AddWithValue("@FileHash", FileHash);
                        sqlCmd.Parameters.AddWithValue("@FileSize", FileSize);

                        using (SqlDataReader reader = sqlCmd.ExecuteReader())
                        {
                            if (reader.HasRows)
                            {
                                while (reader.Read())
                                {
                                    // Columns are read by position, 0 to 20, in the order of the
                                    // WhitelistItem constructor, so the table's column order and
                                    // types must match; a NULL in a column read with GetString or
                                    // GetInt32 throws and yields null.
                                    returnValue = new WhitelistItem(reader.GetDateTime(0), reader.GetInt32(1), reader.GetInt32(2), reader.GetInt32(3), reader.GetString(4), reader.GetString(5),
                                                                            reader.GetString(6), reader.GetString(7), (ulong)reader.GetInt64(8), reader.GetInt32(9), reader.GetDouble(10), reader.GetDouble(11), reader.GetDouble(12), reader.GetDouble(13), reader.GetString(14),
                                                                            reader.GetInt32(15), reader.GetInt32(16), reader.GetInt32(17), reader.GetInt32(18),
                                                                            reader.GetDateTime(19), reader.GetString(20));

                                    // Only the first matching row is used.
                                    break;
                                }
                            }
                            else
                            {
                                returnValue = null;
                            }
                        }
                    }
                }
            }
            catch (Exception expn)
            {
                DeveloperLog.LogError("Whitelist search error with message: " + expn.Message + " and stack: " + expn.StackTrace);
                returnValue = null;
            }

            return returnValue;
        }

        [EnvironmentPermission(SecurityAction.Demand, Unrestricted = true)]
        void IWhitelistCloud.CleanupWhitelist()
        {
            CleanupWhitelist();
        }

        /// <summary>
        /// Removes entries whose file is missing or has size zero, and entries whose file now
        /// hashes differently, so that the next scan can register the file again. An exception
        /// stops the loop, leaves the remaining entries unchecked and leaves IsMonitoringEnabled
        /// unchanged.
        /// </summary>
        private void CleanupWhitelist()
        {
            try
            {
                foreach (var whitelistItem in WhitelistPolicy.Storage.GetAllWhitelistItems().ToList())
                {
                    if (File.Exists(whitelistItem.FilePath) == false || whitelistItem.FileSize == 0)
                    {
                        // Removal is gated on HasReadPermissionOnFile, which tests the permission
                        // set granted to the AppDomain.
                        if (HasReadPermissionOnFile(whitelistItem.FilePath))
                        {
                            //the check is made to determine if the session account has access to the file -> service accounts may not
                            //without this check and if file does not exist it will proccess a delet with fileinfo result = 0 byte size
                            WhitelistPolicy.Storage.RemoveWhitelistItem(whitelistItem);
                        }
                    }
                    else if(whitelistItem.FileHash.Equals(Crypto.GetSHA256(whitelistItem.FilePath)) == false)
                    {
                        //file was updated but path was the same as item already in whitelist - this removes outdated item so the whitelist can be recreated with new hash
                        if (HasReadPermissionOnFile(whitelistItem.FilePath))
                        {
                            WhitelistPolicy.Storage.RemoveWhitelistItem(whitelistItem);
                        }
                    }
                }

                // Runs only after every entry has been checked without error.
                WhitelistPolicy.IsMonitoringEnabled = false;
            }
            catch (Exception expn)
            {
                DeveloperLog.LogError("Cleanup issue: " + expn.Message + " : " + expn.StackTrace);
            }
        }

        string IWhitelistCloud.GetSHA256(string processPath)
        {
            return Crypto.GetSHA256(processPath);
        }

        /// <summary>
        /// Removes every invalid path character, then strips "system32" or "system64" when the path
        /// starts with it. Replace removes every occurrence, not only the leading one:
        /// "system32\a\system32x" becomes "\a\x".
        /// </summary>
        internal string SanitizePath(string path)
        {
            foreach (char c in Path.GetInvalidPathChars())
            {
                path = path.Replace(Convert.ToString(c), "");
            }

            if (path.StartsWith("system32"))
                path = path.Replace("system32", "");

            if (path.StartsWith("system64"))
                path = path.Replace("system64", "");

            return path;
        }

        /// <summary>
        /// Null or empty counts as having no invalid characters; callers reject empty paths
        /// separately.
        /// </summary>
        private bool FilePathHasInvalidChars(string file)
        {
            if (string.IsNullOrEmpty(file))
                return false;
            
            return file.IndexOfAny(Path.GetInvalidPathChars()) >= 0;
        }

        /// <summary>
        /// MainModule is tried first; if it throws, for example when a process is access-denied or
        /// has a different bitness, the "system" marker triggers the native fallback. Every path
        /// returned is lower case.
        /// </summary>
        [EnvironmentPermission(SecurityAction.Demand, Unrestricted = true)]
        private string GetExecutablePath(Process Process)
        {
            string actualFilePath;

            try
            {
                actualFilePath = Process.MainModule.FileName;
            }
            catch (Exception)
            {
                actualFilePath = "system";
            }

            if (actualFilePath != "system")
                return actualFilePath.ToLower();

            StringBuilder fileNameBuilder = new StringBuilder(1024);
            // PROCESS_QUERY_LIMITED_INFORMATION is the smallest right that
            // QueryFullProcessImageName needs; when OpenProcess fails, the method returns
            // "system".
            IntPtr hProcess = NativeMethods.OpenProcess(NativeMethods.ProcessAccessRight.PROCESS_QUERY_LIMITED_INFORMATION, false, Process.Id);

            if (hProcess != IntPtr.Zero)
            {
                try
                {
                    int bufferSize = fileNameBuilder.Capacity;

                    // bufferSize goes in as the 1024-character capacity and comes back as the
                    // number of characters written; flag 0 asks for a Win32-style path rather than
                    // a device path.
                    if (NativeMethods.QueryFullProcessImageName(hProcess, 0, fileNameBuilder, out bufferSize))
                    {
                        return fileNameBuilder.ToString().ToLower();
                    }
                }
                catch (Exception)
                {
                    // An exception during the query makes the method return "noaccess".
                    actualFilePath = "noaccess";
                }
                finally
                {
                    // The handle is closed on every path once it has been opened.
                    NativeMethods.CloseHandle(hProcess);
                }
            }

            return actualFilePath.ToLower();
        }

        [EnvironmentPermission(SecurityAction.Demand, Unrestricted = true)]
        string IWhitelistCloud.GetGUIProcessPath(int processId)
        {
            // GetProcessById throws ArgumentException for an unknown id; it is not caught and
            // reaches the WCF caller. After that the method follows the same two steps as
            // GetExecutablePath.
            var Process = System.Diagnostics.Process.GetProcessById(processId); //get the actual process by its process id
            string actualFilePath;

            try
            {
                actualFilePath = Process.MainModule.FileName;
            }
            catch (Exception)
            {
                actualFilePath = "system";
            }

            if (actualFilePath != "system")
                return actualFilePath.ToLower();

            StringBuilder fileNameBuilder = new StringBuilder(1024);
            IntPtr hProcess = NativeMethods.OpenProcess(NativeMethods.ProcessAccessRight.PROCESS_QUERY_LIMITED_INFORMATION, false, Process.Id);

            if (hProcess != IntPtr.Zero)
            {
                try
                {
                    int bufferSize = fileNameBuilder.Capacity;

                    if (NativeMethods.QueryFullProcessImageName(hProcess, 0, fileNameBuilder, out bufferSize))
                    {
                        return fileNameBuilder.ToString().ToLower();
                    }
                }
                catch (Exception)
                {
                    actualFilePath = "noaccess";
                }
                finally
                {
                    NativeMethods.CloseHandle(hProcess);
                }
            }

            return actualFilePath.ToLower();
        }

        /// <summary>
        /// Builds a string from the file's Authenticode certificate. With a system-validated
        /// signature it reads
        /// "&lt;thumbprint&gt;CN=&lt;publisher&gt;&lt;II&gt;&lt;valid&gt;&lt;II&gt;&lt;flag&gt;?";
        /// otherwise it reads
        /// "&lt;thumbprint&gt;,CN=&lt;publisher&gt;|&lt;valid&gt;,&lt;flag&gt;?&lt;smartscreen&gt;",
        /// for example "&lt;thumbprint&gt;,CN=Foo|True,True?0". The smartscreen part is omitted in
        /// publisher-only mode.
        /// </summary>
        [EnvironmentPermission(SecurityAction.LinkDemand, Unrestricted = true)]
        internal string GetSignatureInfo(string processPath, bool GetPublisherOnly = false)
        {
            bool signatureValidated;
            X509Certificate2 certificate;
            string returnValue = string.Empty;
            string publickey, publisher;
            bool valid;

            X509Certificate cert = null;

            try
            {
                if (FilePathHasInvalidChars(processPath))
                    return string.Empty;

                // A null path throws here; the catch returns an empty string without logging,
                // because no certificate has been read yet.
                if (processPath.Length < 1)
                    return string.Empty;

                // Shadow-copy and "\??\" prefixes are stripped so that the file check and the
                // certificate read get a usable path.
                if (processPath.StartsWith(@"\device\harddiskvolumeshadowcopy"))
                    processPath = processPath.Replace(@"\device\harddiskvolumeshadowcopy", "");

                if (processPath.StartsWith(@"\??\"))
                    processPath = processPath.Replace(@"\??\", "");

                if (WhitelistPolicy.EndsWithKnownSuffix(processPath) == false)
                    return string.Empty;

                signatureValidated = IsValidWindowsSystemFile(processPath);

                // "Local Accounts" is returned when no certificate details are added afterwards,
                // for example for an unsigned file under C:\Windows.
                if (signatureValidated || processPath.StartsWith("C:\\Windows\\", StringComparison.OrdinalIgnoreCase))
                    returnValue = "Local Accounts";

                // Unsigned files make CreateFromSignedFile throw, which ends the method with
                // whatever returnValue holds so far.
                cert = X509Certificate2.CreateFromSignedFile(processPath);
                certificate = new X509Certificate2(cert);

                publickey = string.Empty;
                publisher = string.Empty;

                valid = false;

                //If the certificate exists, get its details
                if (certificate.Thumbprint.Length > 0)
                    publickey = certificate.Thumbprint;

                //Grab publisher name and organization
                if (certificate.SubjectName.Name.Length > 0)
                {
                    // From `CN=Foo, O="Foo, Inc.", C=US` the text after O= is `"Foo, Inc.", C=US`;
                    // its first quote is at index 0, below 3, so the split on ',' gives `"Foo`,
                    // and removing the quotes leaves Foo.
                    if (certificate.SubjectName.Name.Contains("O="))
                    {
                        publisher = certificate.SubjectName.Name.Substring(certificate.SubjectName.Name.IndexOf("O=")).Replace("O=", "");

                        publisher = (publisher.IndexOf("\"") >= 3 ? publisher.Substring(0, publisher.IndexOf("\"") - 3) : publisher.Split(',')[0]).TrimEnd(new char[] { ',' }).Replace("\"", "").Replace(",", "").Trim(); //finally gets least complex string (removes down to first quotation mark, or else to the next field, cleans odd formatting)
                    }
                    else
                    {
                        // Without an O= field, the whole subject with "CN=" and the quotes removed
                        // becomes the publisher.
                        publisher = certificate.SubjectName.Name.Replace("CN=", "").Replace("\"", "");
                    }
                }

                //Cert can not be valid and still present so both checks are required
                if (certificate.Verify())
                    valid = true;

                //Format return string with public key and publisher
                if (!string.IsNullOrEmpty(publickey))
                {
                    // Certificate details are added only when a thumbprint exists. The valid part
                    // reflects certificate.Verify, which checks the chain, so a file can carry a
                    // thumbprint and still report False.
                    if (GetPublisherOnly == true)
                    {
                        if (signatureValidated)
                        {
                            returnValue = publickey + "CN=" + publisher + "<II>" + valid.ToString() + "<II>" + true.ToString() + "?";
                        }
                        else
                        {
                            returnValue = publickey + ",CN=" + publisher + "|" + valid.ToString() + "," + false.ToString() + "?";
                        }
                    }
                    else
                    {
                        if (signatureValidated)
                        {
                            returnValue = publickey + "CN=" + publisher + "<II>" + valid.ToString() + "<II>" + SignatureVerifier.VerifySignature(processPath).ToString() + "?";
                        }
                        else
                        {
                            returnValue = publickey + ",CN=" + publisher + "|" + valid.ToString() + "," + SignatureVerifier.VerifySignature(processPath).ToString() + "?" + GetSmartscreenResult(publisher).ToString();
                        }
                    }
                }
            }
            catch (Exception exp)
            {
                // Only failures after the certificate has been read are logged, so unsigned files
                // return quietly.
                if (cert != null)
                    DeveloperLog.LogError("Publisher information retrieval error with messag: " + exp.Message + " and stack: " + exp.StackTrace);
            }

            return returnValue;
        }

        /// <summary>
        /// Looks up the publisher with Mode 0 and returns column 1 of the last matching row; no row
        /// gives 0 and an error gives -1.
        /// </summary>
        private static int GetSmartscreenResult(string publisher)
        {
            int returnValue;

            try
            {
                int smartScreenBehavior = 0;

                using (SqlConnection conn = new SqlConnection(WhitelistPolicy.DatabaseConnectionString))
                {
                    using (SqlCommand sqlCmd = new SqlCommand("SELECT * FROM " + WhitelistPolicy.SmartScreenTableName + " WHERE Name = @Name AND Mode = @Mode", conn))
                    {
                        sqlCmd.Connection = conn;

                        conn.Open();
                        sqlCmd.Parameters.AddWithValue("@Name", publisher);
                        sqlCmd.Parameters.AddWithValue("@Mode", 0);

                        using (SqlDataReader reader = sqlCmd.ExecuteReader())
                        {
                            if (reader.HasRows)
                            {
                                while (reader.Read())
                                {
                                    smartScreenBehavior = reader.GetInt32(1);
                                }
                            }
                        }
                    }
                }

                returnValue = smartScreenBehavior;
            }
            catch (Exception expn)
            {
                DeveloperLog.LogError("Smartscreen search error with message: " + expn.Message + " and stack: " + expn.StackTrace);
                returnValue = -1;
            }

            return returnValue;
        }

        /// <summary>
        /// Tests whether a read permission on the path is within the permission set of the current
        /// AppDomain; it does not read file ACLs and does not check that the file exists. Only
        /// UnauthorizedAccessException is caught here, so other exceptions from building the
        /// permission reach the caller.
        /// </summary>
        private static bool HasReadPermissionOnFile(string filePath)
        {
            bool returnValue;

            try
            {
                PermissionSet permSet = new PermissionSet(PermissionState.None);

                FileIOPermission readPermission = new FileIOPermission(FileIOPermissionAccess.Read, filePath);
                permSet.AddPermission(readPermission);

                if (permSet.IsSubsetOf(AppDomain.CurrentDomain.PermissionSet))
                {
                    returnValue = true;
                }
                else
                {
                    returnValue = false;
                }
            }
            catch (UnauthorizedAccessException)
            {
                DeveloperLog.LogError("HasReadPermissionOnFile denied for file: " + filePath);
                returnValue = false;
            }

            return returnValue;
        }

        [EnvironmentPermission(SecurityAction.Demand, Unrestricted = true)]
        bool IWhitelistCloud.IsValidWindowsSystemFile(string filePath)
        {
            return IsValidWindowsSystemFile(filePath);
        }

        /// <summary>
        /// True only for a non-empty, existing, permitted path under
        /// WhitelistPolicy.SystemDriveRoot whose signature verifies as Trusted or SecuritySettings.
        /// The path is lower-cased before the root comparison, so SystemDriveRoot must itself be
        /// lower case to match. A null path throws and is logged as false.
        /// </summary>
        private bool IsValidWindowsSystemFile(string filePath)
        {
            ProcessHelper.Native.VerifyResult verifyResult;
            bool returnValue;

            try
            {
                if (filePath.Length > 0 &&                                       //presence of filepath check
                    File.Exists(filePath) &&                                     //check for existance
                    HasReadPermissionOnFile(filePath) &&                         //check for NTFS ACL to read the file
                    filePath.ToLower().StartsWith(WhitelistPolicy.SystemDriveRoot))  //check to see if windows folder is part of filepath
                {
                    verifyResult = ProcessHelper.Native.Cryptography.VerifyFile(filePath);   // Verify the file - if invalid proceed to return default value
                    
                    if (verifyResult == ProcessHelper.Native.VerifyResult.Trusted || verifyResult == ProcessHelper.Native.VerifyResult.SecuritySettings)
                    {
                        returnValue = true;
                    }
                    else
                    {
                        returnValue = false;
                    }
                }
                else
                {
                    returnValue = false;
                }
            }
            catch (Exception expn)
            {
                DeveloperLog.LogError("Non-compliance with file: " + expn.Message + " : " + expn.StackTrace);
                returnValue = false;
            }

            return returnValue;
        }

        private bool IsInternetConnected()
        {
            int connVal = 0;

            // The connection flags returned by the call are discarded; only the boolean result is
            // used.
            return NativeMethods.InternetGetConnectedState(ref connVal, 0);
        }

        /// <summary>
        /// True when the system reports a connection and a request to a fixed public address opens
        /// within the given timeout; any exception gives false. Each process or file checked
        /// triggers this network probe again.
        /// </summary>
        internal bool CheckInternetAccess(int timeout)
        {
            bool returnValue;

            try
            {
                bool serverExists = false;

                if (IsInternetConnected())
                {
                    using (MyWebClient client = new MyWebClient(timeout))
                    {
                        // The stream is opened only to prove the server answered, then disposed at
                        // once.
                        using (client.OpenRead("http://www.google.com"))
                        {
                            serverExists = true;
                        }
                    }

                    if (serverExists == false)
                    {
                        using (MyWebClient client = new MyWebClient(timeout))
                        {
                            using (client.OpenRead(WhitelistPolicy.CloudUrl))
                            {
                                serverExists = true;
                            }
                        }
                    }

                    returnValue = serverExists;
                }
                else
                {
                    returnValue = false;
                }
            }
            catch (Exception)
            {
                returnValue = false;
            }

            return returnValue;
        }

        #endregion

        /// <summary>
        /// Runs the shared dispose logic with disposing set to true.
        /// </summary>
        public void Dispose()
        {
            Dispose(true);
        }

        /// <summary>
        /// Sets the flag on the first call and does nothing on later calls.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (disposed)
                return;
            else
                disposed = true;
        }
    }
}
