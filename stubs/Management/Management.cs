// Stand-in for System.Management (WMI): the two queries the hardware-id code makes,
// answered from this machine. win32_processor gives processorid, built like WMI's from the
// CPU's family, model and stepping in /proc/cpuinfo; win32_diskdrive gives signature, taken
// from /etc/machine-id, this Linux machine's fixed install id.
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace System.Management
{
    public class ManagementObject
    {
        readonly Dictionary<string, object> properties;
        internal ManagementObject(Dictionary<string, object> properties) { this.properties = properties; }

        public object this[string propertyName] => properties.TryGetValue(propertyName.ToLowerInvariant(), out var v) ? v : null;
    }

    public class ManagementObjectCollection : IEnumerable
    {
        readonly List<ManagementObject> items;
        internal ManagementObjectCollection(List<ManagementObject> items) { this.items = items; }
        public IEnumerator GetEnumerator() => items.GetEnumerator();
    }

    public class ManagementObjectSearcher
    {
        readonly string table;

        public ManagementObjectSearcher(string queryString)
        {
            table = queryString.Split(' ').Last().ToLowerInvariant();
        }

        public ManagementObjectCollection Get()
        {
            var items = new List<ManagementObject>();
            if (table == "win32_processor")
                items.Add(new ManagementObject(new Dictionary<string, object> { ["processorid"] = ProcessorId() }));
            else if (table == "win32_diskdrive")
                items.Add(new ManagementObject(new Dictionary<string, object> { ["signature"] = DiskSignature() }));
            return new ManagementObjectCollection(items);
        }

        static string ProcessorId()
        {
            var info = File.ReadLines("/proc/cpuinfo").TakeWhile(l => l.Trim() != "")
                .Select(l => l.Split(new[] { ':' }, 2)).Where(p => p.Length == 2)
                .GroupBy(p => p[0].Trim()).ToDictionary(g => g.Key, g => g.First()[1].Trim());
            int Field(string name) => info.TryGetValue(name, out var v) && int.TryParse(v, out var n) ? n : 0;
            int family = Field("cpu family"), model = Field("model"), stepping = Field("stepping");
            // The CPUID signature: stepping, model and family, with the extended fields above 15.
            int signature = stepping & 0xF | (model & 0xF) << 4 | Math.Min(family, 15) << 8
                | (model >> 4) << 16 | Math.Max(family - 15, 0) << 20;
            return signature.ToString("X16");
        }

        static uint DiskSignature()
        {
            var id = File.Exists("/etc/machine-id") ? File.ReadAllText("/etc/machine-id").Trim() : "";
            return id.Length >= 8 ? Convert.ToUInt32(id.Substring(0, 8), 16) : 0;
        }
    }
}
