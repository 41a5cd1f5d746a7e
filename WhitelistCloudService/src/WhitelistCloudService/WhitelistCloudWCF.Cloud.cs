using System.Configuration;

namespace WhitelistCloudService
{
    public partial class WhitelistCloudWCF
    {
        /// <summary>The cloud's file analysis address: the setting "AnalysisUrl" of the service's App.config.</summary>
        private static string ReturnAnalysisURL()
        {
            return ConfigurationManager.AppSettings["AnalysisUrl"];
        }
    }
}
