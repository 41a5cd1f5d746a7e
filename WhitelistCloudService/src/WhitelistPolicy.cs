/*
 * Holds the service's process-wide whitelist settings and the checks made with them. Static fields
 * start in declaration order when the class is first used. StoragePath must therefore precede
 * Storage, and the three folder paths must precede SearchRoots, or those would be built from null.
 * The suffix and prefix checks each scan a fixed list and stop at the first match.
 * RegisterWhitelistItem adds an item to the shared store only when it is not already there.
 */
using System;
using System.IO;
using System.Reflection;
using Microsoft.Win32;
using WhitelistCloudService;

#nullable enable
internal static class WhitelistPolicy
{
  internal static bool IsEnabled;
  internal static string? LastBlockedPath;
  internal static bool IsMonitoringEnabled = true;
  internal static string? RegistryCategory = WhitelistPolicy.GetOSVersion();
  /// <summary>
  /// For example, a system folder on drive C gives c:\ followed by the looked-up text.
  /// </summary>
  internal static string SystemDriveRoot = Path.GetPathRoot(Environment.SystemDirectory).ToLower() + StringLookup.ln("", 8);
  internal static string CurrentUserName = Environment.UserName;
  internal static bool HasUserExited = false;
  internal static string StoragePath = AppPaths.GetStatusDirectory();
  internal static WhitelistStorage Storage = new WhitelistStorage(WhitelistPolicy.StoragePath);
  /// <summary>
  /// 500 × 1024 × 1024 bytes, that is 500 MiB.
  /// </summary>
  internal static long MaxFileSizeBytes = 524288000;
  internal static string CloudUrl = StringLookup.ln("", 4);
  internal static string FallbackLabel = StringLookup.ln("", 7);
  internal static string DatabaseConnectionString = StringLookup.ln("", 1);
  internal static string WhitelistTableName = StringLookup.ln("", 5);
  internal static string SmartScreenTableName = StringLookup.ln("", 3);
  /// <summary>
  /// GetEnvironmentVariable gives null when the variable is unset, and that null is then copied
  /// into SearchRoots.
  /// </summary>
  internal static string TempPath = Environment.GetEnvironmentVariable(StringLookup.ln("", 3));
  internal static string UserProfilePath = Environment.GetEnvironmentVariable(StringLookup.ln("", 0));
  internal static string LocalAppDataPath = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData);
  internal static string[] SearchRoots = new string[4]
  {
    StringLookup.ln("", 6),
    WhitelistPolicy.TempPath,
    WhitelistPolicy.UserProfilePath,
    WhitelistPolicy.LocalAppDataPath
  };
  private static string[] ProgramFiles = WhitelistPolicy.GetProgramFilesDirs();
  /// <summary>
  /// Matched by EndsWith on the lowercased input, so an entry without a dot also matches the end of
  /// a longer name: Notes.TXT matches txt.
  /// </summary>
  private static string[] BadExtensions = new string[13]
  {
    "csv",
    ".rtf",
    "txt",
    ".pdf",
    ".html",
    ".htm",
    ".log",
    ".jpg",
    ".png",
    ".bmp",
    "tiff",
    "rtf",
    "html"
  };
  /// <summary>
  /// Matched ignoring case, so config.JSON matches json.
  /// </summary>
  private static string[] GoodExtensions = new string[20]
  {
    "mdb",
    "asp",
    "csv",
    "xml",
    "html",
    "php",
    "pl",
    "py",
    "rb",
    "json",
    "cs",
    "fs",
    "vb",
    "cpp",
    "c",
    "java",
    "mdb",
    "manifest",
    ".xml.dat",
    ".dat"
  };
  /// <summary>
  /// Matched with StartsWith on the lowercased name, so Firefox.exe matches firefox.
  /// </summary>
  private static string[] CommonProcesses = new string[13]
  {
    "firefox",
    "chrome",
    "brave",
    "explorer",
    "opera",
    "pidgin",
    "kindle",
    "messenger",
    "winrar",
    "whatsapp",
    "mozilla",
    "chromium",
    "thunderbird"
  };

  internal static bool HasBlockedSuffix(string ext)
  {
    foreach (string badExtension in WhitelistPolicy.BadExtensions)
    {
      if (ext.ToLower().EndsWith(badExtension))
        return true;
    }
    return false;
  }

  internal static bool EndsWithKnownSuffix(string ext)
  {
    foreach (string goodExtension in WhitelistPolicy.GoodExtensions)
    {
      if (ext.EndsWith(goodExtension, StringComparison.OrdinalIgnoreCase))
        return true;
    }
    return false;
  }

  /// <summary>
  /// Gives six entries on a 64-bit system and five otherwise. The environment values are lowercased
  /// because StartsWithSystemPrefix compares them with a lowercased path.
  /// </summary>
  private static string[] GetProgramFilesDirs()
  {
    if (Environment.Is64BitOperatingSystem)
      return new string[6]
      {
        Environment.GetEnvironmentVariable(StringLookup.ln("", 2)).ToLower(),
        Environment.GetEnvironmentVariable(StringLookup.ln("", 6)).ToLower(),
        StringLookup.ln("", 6),
        StringLookup.ln("", 7),
        StringLookup.ln("", 4),
        StringLookup.ln("", 0)
      };
    return new string[5]
    {
      Environment.GetEnvironmentVariable(StringLookup.ln("", 0)).ToLower(),
      StringLookup.ln("", 0),
      StringLookup.ln("", 8),
      StringLookup.ln("", 2),
      StringLookup.ln("", 8)
    };
  }

  internal static bool StartsWithSystemPrefix(string path)
  {
    foreach (string programFilesDir in WhitelistPolicy.ProgramFiles)
    {
      if (path.ToLower().StartsWith(programFilesDir))
        return true;
    }
    return false;
  }

  internal static bool StartsWithBlockedPrefix(string processName)
  {
    foreach (string commonProcess in WhitelistPolicy.CommonProcesses)
    {
      if (processName.ToLower().StartsWith(commonProcess))
        return true;
    }
    return false;
  }

  /// <summary>
  /// Errors from the store are logged, not thrown, so a failed registration leaves the caller
  /// running.
  /// </summary>
  internal static void RegisterWhitelistItem(WhitelistItem item)
  {
    try
    {
      if (WhitelistPolicy.Storage.DoesWhitelistItemExist(item))
        return;
      WhitelistPolicy.Storage.AddWhitelistItem(item);
    }
    catch (Exception ex)
    {
      DeveloperLog.LogError(StringLookup.ln("", 5) + ex.Message + StringLookup.ln("", 8) + ex.StackTrace);
    }
  }

  private static string GetOSVersion()
  {
    // Registry.GetValue returns the given default when the key exists but the value does not.
    string registryValue = Registry.GetValue(StringLookup.ln("", 5), StringLookup.ln("", 1), "").ToString();
    string osVersion = StringLookup.ln("", 4);
    // The branches run in order and the first match wins; a value matching none keeps the default
    // set above.
    if (registryValue.Contains(StringLookup.ln("", 4)) || registryValue.Contains(StringLookup.ln("", 2)) || registryValue.Contains(StringLookup.ln("", 7)))
      osVersion = StringLookup.ln("", 5);
    else if (registryValue.Contains(StringLookup.ln("", 2)) || registryValue.Contains(StringLookup.ln("", 0)))
      osVersion = StringLookup.ln("", 1);
    else if (registryValue.Contains(StringLookup.ln("", 6)) || registryValue.Contains(StringLookup.ln("", 8)))
      osVersion = StringLookup.ln("", 8);
    return osVersion;
  }

  internal static string GetInformationalVersion()
  {
    // GetCustomAttributes gives an empty array when the assembly lacks the attribute, which
    // selects the looked-up fallback.
    object[] customAttributes = Assembly.GetExecutingAssembly().GetCustomAttributes(typeof (AssemblyInformationalVersionAttribute), false);
    return customAttributes == null || customAttributes.Length == 0 ? StringLookup.ln("", 7) : Convert.ToString(((AssemblyInformationalVersionAttribute) customAttributes[0]).InformationalVersion);
  }
}
