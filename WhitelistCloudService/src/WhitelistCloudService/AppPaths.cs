using System;
using System.IO;

namespace WhitelistCloudService
{
    /// <summary>Where the program keeps its files.</summary>
    public static class AppPaths
    {
        /// <summary>The whitelist file that the client and the service share, in the machine's common application
        /// data folder (its folder is made if missing).</summary>
        public static string GetStatusDirectory()
        {
            string folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "WhitelistCloud");
            Directory.CreateDirectory(folder);
            return Path.Combine(folder, "whitelist.db");
        }
    }
}
