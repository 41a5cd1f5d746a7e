// Stand-in for the Windows service control manager (System.ServiceProcess.ServiceController), which
// Mono does not implement on Linux. A service counts as running while its mono-service lock file names
// a live process; Start runs the service's exe with mono-service. The Windows Firewall service (MpsSvc) is
// the firewall stand-in (stubs/NetFwTypeLib): it runs while that firewall keeps its state file on this
// machine. Only the members the client and the service call.
using System;
using System.Diagnostics;
using System.IO;
using System.Threading;

namespace System.ServiceProcess
{
    public enum ServiceControllerStatus
    {
        Stopped = 1,
        StartPending = 2,
        Running = 4,
    }

    public class ServiceController : IDisposable
    {
        private Process starting;

        public ServiceController(string name)
        {
            ServiceName = name;
        }

        public string ServiceName { get; }

        /// <summary>Folder of the lock files: $WHITELISTCLOUD_RUN_DIR, else the temp folder (/tmp).</summary>
        public static string LockDirectory =>
            Environment.GetEnvironmentVariable("WHITELISTCLOUD_RUN_DIR") ?? Path.GetTempPath();

        public string LockFile => Path.Combine(LockDirectory, ServiceName + ".lock");

        /// <summary>The service's exe, beside the client's exe.</summary>
        public string ExecutablePath => Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ServiceName + ".exe");

        public ServiceControllerStatus Status
        {
            get
            {
                if (ServiceName == "MpsSvc")
                    return File.Exists(NetFwTypeLib.FirewallStore.StateFile) ? ServiceControllerStatus.Running : ServiceControllerStatus.Stopped;
                if (IsAlive(ReadPid()))
                    return ServiceControllerStatus.Running;
                return starting != null && !starting.HasExited ? ServiceControllerStatus.StartPending : ServiceControllerStatus.Stopped;
            }
        }

        public void Start()
        {
            if (!File.Exists(ExecutablePath))
                throw new InvalidOperationException("Cannot start service " + ServiceName + ": " + ExecutablePath + " not found.");
            Directory.CreateDirectory(LockDirectory);
            starting = Process.Start(new ProcessStartInfo("mono-service",
                $"-d:\"{Path.GetDirectoryName(ExecutablePath)}\" -l:\"{LockFile}\" \"{ExecutablePath}\"") { UseShellExecute = false });
        }

        public void WaitForStatus(ServiceControllerStatus desiredStatus, TimeSpan timeout)
        {
            var deadline = DateTime.UtcNow + timeout;
            while (Status != desiredStatus)
            {
                if (DateTime.UtcNow >= deadline)
                    throw new TimeoutException("Service " + ServiceName + " did not reach " + desiredStatus + ".");
                Thread.Sleep(250);
            }
        }

        private int ReadPid()
        {
            try
            {
                return int.TryParse(File.ReadAllText(LockFile).Trim(), out int pid) ? pid : 0;
            }
            catch (IOException)
            {
                return 0;
            }
        }

        private static bool IsAlive(int pid)
        {
            if (pid <= 0)
                return false;
            try
            {
                return !Process.GetProcessById(pid).HasExited;
            }
            catch (ArgumentException)
            {
                return false;
            }
        }

        public void Dispose()
        {
            starting?.Dispose();
        }
    }
}
