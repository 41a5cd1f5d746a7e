extern alias WindowsServices;
using System;
using System.IO;
using System.ServiceModel;
using WindowsServices::System.ServiceProcess;
using WhitelistCloudService.VBProcessWatcher;

namespace WhitelistCloudService
{
    /// <summary>
    /// The Windows service: it serves WhitelistCloudWCF on the endpoint of its App.config and evaluates each new
    /// process that the ProcessWatcher reports.
    /// </summary>
    public class AgentService : ServiceBase
    {
        public const string Name = "WhitelistCloudService";

        private WhitelistCloudWCF service;
        private ServiceHost host;
        private ProcessWatcher watcher;

        public AgentService()
        {
            ServiceName = Name;
        }

        public static void Main()
        {
            Run(new AgentService());
        }

        protected override void OnStart(string[] args)
        {
            service = new WhitelistCloudWCF();
            host = new ServiceHost(service);
            host.Open();

            watcher = new ProcessWatcher();
            watcher.ProcessCreated += OnProcessCreated;
            watcher.Start();
            DeveloperLog.LogInfo("Service started");
        }

        protected override void OnStop()
        {
            watcher?.Stop();
            watcher?.Dispose();
            host?.Close();
            service?.Dispose();
            DeveloperLog.LogInfo("Service stopped");
        }

        /// <summary>The watcher hands on the new process's command line: its program is the first (or quoted) word.</summary>
        private void OnProcessCreated(string commandLine)
        {
            string path = commandLine.Trim();
            path = path.StartsWith("\"") ? path.Substring(1).Split('"')[0] : path.Split(' ')[0];
            service.EvaluateProcess(() => Path.GetFileNameWithoutExtension(path), () => path.ToLower(), -1);
        }
    }
}
