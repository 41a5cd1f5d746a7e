// Stand-in for the Windows Firewall COM library (NetFwTypeLib: HNetCfg.FwMgr, HNetCfg.FwPolicy2, HNetCfg.FWRule),
// which Linux lacks. It keeps the firewall's rules and its on/off state in one file, so that every process on this
// machine (the client and the service) sees the same firewall: $WHITELISTCLOUD_FIREWALL_DIR/firewall.txt, by default
// in the temporary folder (/tmp/WhitelistCloud.Firewall/firewall.txt). It filters no traffic.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

[assembly: InternalsVisibleTo("WhitelistCloud.Stubs.ServiceProcess")]

namespace NetFwTypeLib
{
    public enum NET_FW_PROFILE_TYPE2_ { NET_FW_PROFILE2_DOMAIN = 1, NET_FW_PROFILE2_PRIVATE = 2, NET_FW_PROFILE2_PUBLIC = 4, NET_FW_PROFILE2_ALL = 0x7FFFFFFF }
    public enum NET_FW_RULE_DIRECTION_ { NET_FW_RULE_DIR_IN = 1, NET_FW_RULE_DIR_OUT = 2, NET_FW_RULE_DIR_MAX = 3 }
    public enum NET_FW_ACTION_ { NET_FW_ACTION_BLOCK = 0, NET_FW_ACTION_ALLOW = 1, NET_FW_ACTION_MAX = 2 }

    public interface INetFwRule
    {
        string Name { get; set; }
        string ApplicationName { get; set; }
        NET_FW_RULE_DIRECTION_ Direction { get; set; }
        NET_FW_ACTION_ Action { get; set; }
        int Profiles { get; set; }
        int Protocol { get; set; }
        bool Enabled { get; set; }
        string InterfaceTypes { get; set; }
    }

    public interface INetFwRules : IEnumerable
    {
        int Count { get; }
        void Add(INetFwRule rule);
        void Remove(string name);
    }

    public interface INetFwPolicy2 { INetFwRules Rules { get; } }
    public interface INetFwProfile { bool FirewallEnabled { get; set; } }
    public interface INetFwPolicy { INetFwProfile CurrentProfile { get; } }
    public interface INetFwMgr { INetFwPolicy LocalPolicy { get; } }

    [ComVisible(true), ProgId("HNetCfg.FWRule")]
    public class NetFwRule : INetFwRule
    {
        public string Name { get; set; }
        public string ApplicationName { get; set; }
        public NET_FW_RULE_DIRECTION_ Direction { get; set; } = NET_FW_RULE_DIRECTION_.NET_FW_RULE_DIR_IN;
        public NET_FW_ACTION_ Action { get; set; } = NET_FW_ACTION_.NET_FW_ACTION_ALLOW;
        public int Profiles { get; set; } = (int)NET_FW_PROFILE_TYPE2_.NET_FW_PROFILE2_ALL;
        public int Protocol { get; set; } = 256;
        public bool Enabled { get; set; }
        public string InterfaceTypes { get; set; } = "All";
    }

    [ComVisible(true), ProgId("HNetCfg.FwPolicy2")]
    public class NetFwPolicy2 : INetFwPolicy2
    {
        public INetFwRules Rules { get; } = new FirewallStore();
    }

    [ComVisible(true), ProgId("HNetCfg.FwMgr")]
    public class NetFwMgr : INetFwMgr, INetFwPolicy, INetFwProfile
    {
        public INetFwPolicy LocalPolicy => this;
        public INetFwProfile CurrentProfile => this;
        public bool FirewallEnabled
        {
            get => FirewallStore.Read(out _);
            set { bool _ = FirewallStore.Read(out var rules); FirewallStore.Write(value, rules); }
        }
    }

    /// <summary>The firewall's state file: a line "enabled=True|False", then one rule a line, its fields split by tabs.</summary>
    internal class FirewallStore : INetFwRules
    {
        internal static string StateFile => Path.Combine(Environment.GetEnvironmentVariable("WHITELISTCLOUD_FIREWALL_DIR")
            ?? Path.Combine(Path.GetTempPath(), "WhitelistCloud.Firewall"), "firewall.txt");

        internal static bool Read(out List<INetFwRule> rules)
        {
            rules = new List<INetFwRule>();
            if (!File.Exists(StateFile))
                return true;
            string[] lines = File.ReadAllLines(StateFile);
            foreach (string line in lines.Skip(1))
            {
                string[] f = line.Split('\t');
                rules.Add(new NetFwRule { Name = f[0], ApplicationName = f[1], Direction = (NET_FW_RULE_DIRECTION_)int.Parse(f[2]),
                    Action = (NET_FW_ACTION_)int.Parse(f[3]), Profiles = int.Parse(f[4]), Protocol = int.Parse(f[5]),
                    Enabled = bool.Parse(f[6]), InterfaceTypes = f[7] });
            }
            return lines.Length == 0 || lines[0] != "enabled=False";
        }

        internal static void Write(bool enabled, IEnumerable<INetFwRule> rules)
        {
            Directory.CreateDirectory(Path.GetDirectoryName(StateFile));
            File.WriteAllLines(StateFile, new[] { "enabled=" + enabled }.Concat(rules.Select(r => string.Join("\t",
                r.Name, r.ApplicationName, (int)r.Direction, (int)r.Action, r.Profiles, r.Protocol, r.Enabled, r.InterfaceTypes))));
        }

        public int Count { get { Read(out var rules); return rules.Count; } }

        /// <summary>
        /// Add, Remove and the FirewallEnabled setter work for any user here and only rewrite the
        /// file, whereas Windows refuses them with an access-denied error unless the caller is
        /// elevated.
        /// </summary>
        public void Add(INetFwRule rule)
        {
            bool enabled = Read(out var rules);
            rules.Add(rule);
            Write(enabled, rules);
        }

        /// <summary>Removes the first rule of that name.</summary>
        public void Remove(string name)
        {
            bool enabled = Read(out var rules);
            int i = rules.FindIndex(r => string.Equals(r.Name, name, StringComparison.OrdinalIgnoreCase));
            if (i >= 0)
                rules.RemoveAt(i);
            Write(enabled, rules);
        }

        public IEnumerator GetEnumerator() { Read(out var rules); return rules.GetEnumerator(); }
    }
}
