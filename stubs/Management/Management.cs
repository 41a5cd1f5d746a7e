// Stand-in for WMI (System.Management), which Mono does not implement (every call throws). It answers from this
// Linux machine: Win32_Process from /proc (ProcessId, CommandLine), an __InstanceCreationEvent for each new process
// (polling /proc), and the hardware classes from /sys/class/dmi/id and /proc/cpuinfo. An unknown class has no
// instances; an unknown property has no value.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Threading;

namespace System.Management
{
    public class PropertyData
    {
        internal PropertyData(string name, object value) { Name = name; Value = value; }
        public string Name { get; }
        public object Value { get; set; }
    }

    public class PropertyDataCollection : IEnumerable
    {
        private readonly Dictionary<string, PropertyData> items = new Dictionary<string, PropertyData>(StringComparer.OrdinalIgnoreCase);
        internal void Add(string name, object value) { items[name] = new PropertyData(name, value); }
        public PropertyData this[string propertyName] =>
            items.TryGetValue(propertyName, out var p) ? p : new PropertyData(propertyName, null);
        public IEnumerator GetEnumerator() => items.Values.GetEnumerator();
    }

    public class ManagementBaseObject : IDisposable
    {
        internal ManagementBaseObject(string className) { ClassName = className; }
        internal string ClassName { get; }
        public PropertyDataCollection Properties { get; } = new PropertyDataCollection();
        public object this[string propertyName] { get => Properties[propertyName].Value; set => Properties.Add(propertyName, value); }
        public void Dispose() { }
    }

    public class ManagementObject : ManagementBaseObject
    {
        internal ManagementObject(string className) : base(className) { }
    }

    public class ManagementObjectCollection : IEnumerable, IDisposable
    {
        private readonly List<ManagementObject> items;
        internal ManagementObjectCollection(IEnumerable<ManagementObject> items) { this.items = items.ToList(); }
        public int Count => items.Count;
        public IEnumerator GetEnumerator() => items.GetEnumerator();
        public void Dispose() { }
    }

    public class ManagementClass : ManagementObject
    {
        public ManagementClass(string path) : base(path ?? "") { }
        /// <summary>
        /// Here the path is used as the class name as given, and an unknown class gives no
        /// instances. System.Management instead accepts namespace paths and fails with a
        /// ManagementException for an invalid class.
        /// </summary>
        public ManagementObjectCollection GetInstances() => new ManagementObjectCollection(Machine.Instances(ClassName));
    }

    /// <summary>Runs "SELECT * FROM Class [WHERE Property = value]".</summary>
    public class ManagementObjectSearcher : IDisposable
    {
        private readonly string query;
        public ManagementObjectSearcher(string queryString) { query = queryString; }

        public ManagementObjectCollection Get()
        {
            // Only one equality test after WHERE is understood, the SELECT list is ignored so
            // every property comes back, and an unknown class yields nothing. WMI parses full WQL,
            // limits results to the selected properties and rejects an invalid class.
            Match m = Regex.Match(query, @"FROM\s+(\w+)(?:\s+WHERE\s+(\w+)\s*=\s*'?([^']*?)'?\s*$)?", RegexOptions.IgnoreCase);
            IEnumerable<ManagementObject> found = Machine.Instances(m.Groups[1].Value);
            if (m.Groups[2].Success)
                found = found.Where(o => string.Equals(Convert.ToString(o[m.Groups[2].Value]), m.Groups[3].Value, StringComparison.OrdinalIgnoreCase));
            return new ManagementObjectCollection(found);
        }

        public void Dispose() { }
    }

    public class EventQuery
    {
        public string QueryLanguage { get; set; } = "WQL";
        public string QueryString { get; set; } = "";
    }

    public class EventArrivedEventArgs : EventArgs
    {
        internal EventArrivedEventArgs(ManagementBaseObject newEvent) { NewEvent = newEvent; }
        public ManagementBaseObject NewEvent { get; }
    }

    public delegate void EventArrivedEventHandler(object sender, EventArrivedEventArgs e);

    /// <summary>Raises an __InstanceCreationEvent (its TargetInstance a Win32_Process) for each process that starts
    /// after Start, looking at /proc every WITHIN seconds of the query (1 if it names none).</summary>
    public class ManagementEventWatcher : IDisposable
    {
        private Thread poller;
        private volatile bool running;

        public EventQuery Query { get; set; } = new EventQuery();
        public event EventArrivedEventHandler EventArrived;

        public void Start()
        {
            if (running)
                return;
            // Everything in the query but WITHIN is ignored, so any event query yields
            // Win32_Process creation events, unlike WMI, which delivers only what the query asks
            // for.
            Match within = Regex.Match(Query.QueryString ?? "", @"WITHIN\s+(\d+(?:\.\d+)?)", RegexOptions.IgnoreCase);
            int interval = (int)(1000 * (within.Success ? double.Parse(within.Groups[1].Value, Globalization.CultureInfo.InvariantCulture) : 1));
            var known = new HashSet<int>(Machine.ProcessIds());
            running = true;
            poller = new Thread(() =>
            {
                while (running)
                {
                    Thread.Sleep(interval);
                    foreach (int pid in Machine.ProcessIds().Where(known.Add).ToList())
                    {
                        ManagementObject process = Machine.Process(pid);
                        if (!running || process == null)
                            continue;
                        var creation = new ManagementBaseObject("__InstanceCreationEvent");
                        creation["TargetInstance"] = process;
                        creation["TIME_CREATED"] = (ulong)DateTime.UtcNow.ToFileTimeUtc();
                        try { EventArrived?.Invoke(this, new EventArrivedEventArgs(creation)); }
                        catch (Exception) { }
                    }
                }
            }) { IsBackground = true };
            poller.Start();
        }

        public void Stop()
        {
            running = false;
            if (poller != null && poller != Thread.CurrentThread)
                poller.Join();
            poller = null;
        }

        public void Dispose() { Stop(); }
    }

    /// <summary>This machine's answers, by WMI class and property name.</summary>
    internal static class Machine
    {
        private static readonly Dictionary<string, Dictionary<string, Func<string>>> Hardware =
            new Dictionary<string, Dictionary<string, Func<string>>>(StringComparer.OrdinalIgnoreCase)
        {
            ["Win32_BaseBoard"] = Props(("Manufacturer", Dmi("board_vendor")), ("Product", Dmi("board_name")), ("SerialNumber", Dmi("board_serial"))),
            ["Win32_BIOS"] = Props(("Manufacturer", Dmi("bios_vendor")), ("Version", Dmi("bios_version")), ("SerialNumber", Dmi("product_serial"))),
            ["Win32_ComputerSystemProduct"] = Props(("UUID", Dmi("product_uuid")), ("Name", Dmi("product_name")), ("Vendor", Dmi("sys_vendor"))),
            ["Win32_Processor"] = Props(("Name", CpuInfo("model name")), ("Manufacturer", CpuInfo("vendor_id"))),
        };

        private static Dictionary<string, Func<string>> Props(params (string, Func<string>)[] props) =>
            props.ToDictionary(p => p.Item1, p => p.Item2, StringComparer.OrdinalIgnoreCase);

        private static Func<string> Dmi(string file) => () =>
        {
            try { return File.ReadAllText("/sys/class/dmi/id/" + file).Trim(); }
            catch (Exception) { return null; }
        };

        private static Func<string> CpuInfo(string key) => () =>
            File.Exists("/proc/cpuinfo") ? File.ReadLines("/proc/cpuinfo").Select(l => l.Split(new[] { ':' }, 2))
                .Where(kv => kv.Length == 2 && kv[0].Trim() == key).Select(kv => kv[1].Trim()).FirstOrDefault() : null;

        internal static IEnumerable<int> ProcessIds() =>
            Directory.GetDirectories("/proc").Select(Path.GetFileName).Where(n => n.All(char.IsDigit)).Select(int.Parse);

        internal static ManagementObject Process(int pid)
        {
            try
            {
                string cmdline = File.ReadAllText("/proc/" + pid + "/cmdline").TrimEnd('\0').Replace('\0', ' ');
                var process = new ManagementObject("Win32_Process");
                process["ProcessId"] = (uint)pid;
                process["CommandLine"] = cmdline.Length == 0 ? null : cmdline;
                return process;
            }
            catch (IOException) { return null; }
            catch (UnauthorizedAccessException) { return null; }
        }

        internal static IEnumerable<ManagementObject> Instances(string className)
        {
            if (string.Equals(className, "Win32_Process", StringComparison.OrdinalIgnoreCase))
                return ProcessIds().Select(Process).Where(p => p != null).ToList();
            if (!Hardware.TryGetValue(className, out var props))
                return new ManagementObject[0];
            var instance = new ManagementObject(className);
            foreach (var p in props)
                instance[p.Key] = p.Value();
            return new[] { instance };
        }
    }
}
