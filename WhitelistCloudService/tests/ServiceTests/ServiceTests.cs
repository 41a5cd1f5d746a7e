/*
 * Runs the service in-process behind a net.tcp ServiceHost and calls it through the client proxy,
 * as the client would. xUnit builds a new instance per test, so each test gets its own temporary
 * folder, port and host, and Dispose tears them down. The folder also holds the stub firewall's
 * state file, which the tests read back line by line.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.ServiceModel;
using WhitelistCloud.WhitelistCloudService;
using Xunit;

namespace ServiceTests
{
    /// <summary>The service's jobs, called through the client's proxy on a started ServiceHost of WhitelistCloudWCF.</summary>
    public class ServiceTests : IDisposable
    {
        private readonly string folder = Path.Combine(Path.GetTempPath(), "ServiceTests-" + Guid.NewGuid().ToString("N"));
        private readonly ServiceHost host;
        private readonly WhitelistCloudClient client;

        public ServiceTests()
        {
            Directory.CreateDirectory(folder);
            Environment.SetEnvironmentVariable("WHITELISTCLOUD_FIREWALL_DIR", folder);

            // Port 0 lets the system pick a free port; the listener is stopped at once so the host
            // can bind that port.
            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            int port = ((IPEndPoint)listener.LocalEndpoint).Port;
            listener.Stop();
            string address = "net.tcp://localhost:" + port + "/WhitelistCloudService";

            // global:: selects the service's own types rather than the proxy types of the same
            // names imported above.
            host = new ServiceHost(new global::WhitelistCloudService.WhitelistCloudWCF());
            // Both ends use unsecured net.tcp bindings so that the channel settings match.
            host.AddServiceEndpoint(typeof(global::WhitelistCloudService.IWhitelistCloud), new NetTcpBinding(SecurityMode.None), address);
            host.Open();
            client = new WhitelistCloudClient(new NetTcpBinding(SecurityMode.None), new EndpointAddress(address));
        }

        public void Dispose()
        {
            // Abort drops the channel without a closing handshake before the host shuts down.
            client.Abort();
            host.Close();
            Directory.Delete(folder, true);
        }

        /// <summary>
        /// The first line is the enabled= header, so a file holding n rules gives n + 1 lines.
        /// </summary>
        private string[] FirewallRules() => File.Exists(Path.Combine(folder, "firewall.txt")) ? File.ReadAllLines(Path.Combine(folder, "firewall.txt")) : new string[0];

        [Fact]
        public void CheckAddFirewallRuleBlocksTheProgramOutboundAndCheckRemoveTakesItAway()
        {
            Assert.True(client.CheckAddFirewallRule(@"C:\Apps\tool.exe"));
            // The expected fields, in order: rule name, program, direction 2 (outbound), action 0
            // (block), profiles 2147483647 (all), protocol 256 (any), enabled, interfaces.
            Assert.Contains("Whitelist agent - C:\\Apps\\tool.exe\tC:\\Apps\\tool.exe\t2\t0\t2147483647\t256\tTrue\tAll", FirewallRules());

            Assert.True(client.CheckAddFirewallRule(@"C:\Apps\tool.exe"));
            // Header plus one rule: adding the same program again still leaves a single rule.
            Assert.Equal(2, FirewallRules().Length);

            Assert.True(client.CheckRemoveFirewallRule(@"C:\Apps\tool.exe"));
            Assert.Equal(new[] { "enabled=True" }, FirewallRules());
        }

        [Fact]
        public void ClearRulesRemovesOnlyTheAgentsRules()
        {
            var other = new NetFwTypeLib.NetFwRule { Name = "Other rule", ApplicationName = @"C:\Other\other.exe" };
            new NetFwTypeLib.NetFwPolicy2().Rules.Add(other);
            client.CheckAddFirewallRule(@"C:\Apps\one.exe");
            client.CheckAddFirewallRule(@"C:\Apps\two.exe");

            Assert.True(client.ClearRules());

            // Header plus the foreign rule, which keeps its place right after the header.
            Assert.Equal(2, FirewallRules().Length);
            Assert.StartsWith("Other rule\t", FirewallRules()[1]);
        }

        [Fact]
        public void CopyFileCopiesAndQuarantineFileMoves()
        {
            string source = Path.Combine(folder, "program.exe");
            File.WriteAllText(source, "program");

            // The copy runs first because quarantining moves the source away.
            client.CopyFile(source, Path.Combine(folder, "copy.exe"));
            client.QuarantineFile(source, Path.Combine(folder, "quarantined.exe"));

            Assert.Equal("program", File.ReadAllText(Path.Combine(folder, "copy.exe")));
            Assert.Equal("program", File.ReadAllText(Path.Combine(folder, "quarantined.exe")));
            Assert.False(File.Exists(source));
        }

        [Fact]
        public void AWhitelistItemAddedIsReadBackWithItsOwnValues()
        {
            // The file's connection string is hidden (README): the path handed in carries it, unenlisted from the
            // ambient transaction that the test runner's thread carries.
            string file = "Data Source=" + Path.Combine(folder, "whitelist.db") + ";Enlist=False";
            Assert.True(global::WhitelistCloudService.Storage.InitializeWhitelistFileSchema(file));
            var storage = new global::WhitelistCloudService.WhitelistStorage(file);
            // A fixed date, unlike the DateTime.Now handed in first, so it can be compared
            // exactly.
            var verdictDate = new DateTime(2024, 5, 6, 7, 8, 9);
            Assert.True(storage.AddWhitelistItem(new global::WhitelistCloudService.WhitelistItem(DateTime.Now, 1, 2, 3, "tool.exe", @"c:\apps\tool.exe", "ABC", "Publisher", 42UL,
                4, 0.1, 0.2, 0.3, 0.4, "user", 5, 6, 7, 8, verdictDate, "analyst")));

            var item = System.Linq.Enumerable.Single(storage.GetAllWhitelistItems());

            // Boxed values compare by type as well as value, so each literal's type must match its
            // property: 42UL equals only a ulong.
            Assert.Equal(new object[] { 1, 2, 3, "tool.exe", @"c:\apps\tool.exe", "ABC", "Publisher", 42UL, 4, 0.1, 0.2, 0.3, 0.4, "user", 5, 6, 7, 8, verdictDate, "analyst" },
                new object[] { item.ValidFile, item.TrustedFile, item.SafeFile, item.FileName, item.FilePath, item.FileHash, item.FilePublisher, item.FileSize,
                    item.SmartScreenResult, item.Algorithm1Probability, item.Algorithm2Probability, item.Algorithm3Probability, item.VoodooAiComposite, item.User,
                    item.UserManuallyAllowed, item.UserFalsePositive, item.MachineID, item.ManualVerdict, item.ManualVerdictDate, item.MalwareAnalyst });
        }

        [Fact]
        public void GetGUIProcessPathGivesTheProcessExecutable()
        {
            using (Process sleep = Process.Start(new ProcessStartInfo("sleep", "5") { UseShellExecute = false }))
            {
                // SpinUntil gives up after 5000 ms and returns false, which the test ignores.
                System.Threading.SpinWait.SpinUntil(() => Process.GetProcessById(sleep.Id).MainModule.FileName.EndsWith("sleep"), 5000); // until the fork has run sleep
                string expected = Path.GetFullPath(Process.GetProcessById(sleep.Id).MainModule.FileName).ToLower();
                Assert.Equal(expected, client.GetGUIProcessPath(sleep.Id));
                // Killed so that the five-second sleep does not outlive the test; disposing only
                // releases the handle.
                sleep.Kill();
            }
        }
    }
}
