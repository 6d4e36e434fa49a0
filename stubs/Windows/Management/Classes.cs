// The WMI classes the parts ask for, answered from this machine (stand-in for Windows' WMI providers):
// Win32_Processor, Win32_NetworkAdapterConfiguration, Win32_Service (the services folder of the ServiceController
// stand-in, stubs/Windows/ServiceController.vb), Win32_LogicalDisk, Win32_OperatingSystem, Win32_ComputerSystem,
// Win32_Directory and SQL Server's FilestreamSettings (recorded for the SQL Server stand-in).
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net.NetworkInformation;
using System.Net.Sockets;

namespace System.Management
{
    internal abstract class WmiClass
    {
        public abstract string Key { get; }
        public abstract IEnumerable<Dictionary<string, object>> Instances();

        public virtual Dictionary<string, object> Instance(string key)
        {
            return Instances().FirstOrDefault(i => string.Equals(Convert.ToString(i[Key]), key, StringComparison.OrdinalIgnoreCase));
        }

        public virtual string[] Parameters(string method) { return null; }
        public virtual uint Invoke(string key, string method, Dictionary<string, object> args) { throw new ManagementException("Method not found"); }

        protected static Dictionary<string, object> Props(params object[] nameValues)
        {
            var d = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
            for (int i = 0; i < nameValues.Length; i += 2) d[(string)nameValues[i]] = nameValues[i + 1];
            return d;
        }

        public static WmiClass Named(string name)
        {
            switch ((name ?? "").ToLowerInvariant())
            {
                case "win32_processor": return new Processor();
                case "win32_networkadapterconfiguration": return new NetworkAdapterConfiguration();
                case "win32_service": return new Service();
                case "win32_logicaldisk": return new LogicalDisk();
                case "win32_operatingsystem": return new OperatingSystem();
                case "win32_computersystem": return new ComputerSystem();
                case "win32_directory": return new DirectoryClass();
                case "filestreamsettings": return new FilestreamSettings();
                default: return null;
            }
        }
    }

    // One instance per physical processor of /proc/cpuinfo. ProcessorId as Windows builds it from CPUID leaf 1
    // (EDX feature bits, then EAX signature), rebuilt from the family/model/stepping and flags the kernel lists;
    // on ARM from the MIDR fields (implementer, variant, part, revision).
    internal class Processor : WmiClass
    {
        private static readonly string[] EdxFlags = { "fpu", "vme", "de", "pse", "tsc", "msr", "pae", "mce", "cx8", "apic", "", "sep", "mtrr", "pge", "mca", "cmov",
                                                       "pat", "pse36", "pn", "clflush", "", "dts", "acpi", "mmx", "fxsr", "sse", "sse2", "ss", "ht", "tm", "ia64", "pbe" };
        public override string Key { get { return "DeviceID"; } }

        public override IEnumerable<Dictionary<string, object>> Instances()
        {
            var cpus = new List<Dictionary<string, string>>();
            Dictionary<string, string> cur = null;
            foreach (var line in File.ReadAllLines("/proc/cpuinfo"))
            {
                int colon = line.IndexOf(':');
                if (colon < 0) { cur = null; continue; }
                if (cur == null) { cur = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase); cpus.Add(cur); }
                cur[line.Substring(0, colon).Trim()] = line.Substring(colon + 1).Trim();
            }
            var sockets = cpus.Where(c => c.ContainsKey("processor")).GroupBy(c => c.ContainsKey("physical id") ? c["physical id"] : "0");
            int n = 0;
            foreach (var socket in sockets)
            {
                var c = socket.First();
                string v;
                yield return Props("DeviceID", "CPU" + n++, "ProcessorId", ProcessorId(c),
                                   "Name", c.TryGetValue("model name", out v) ? v : "", "Manufacturer", c.TryGetValue("vendor_id", out v) ? v : "",
                                   "NumberOfLogicalProcessors", (uint)socket.Count());
            }
        }

        private static string ProcessorId(Dictionary<string, string> c)
        {
            string v;
            if (c.TryGetValue("cpu family", out v))
            {
                int family = int.Parse(v), model = int.Parse(c["model"]), stepping = int.Parse(c.TryGetValue("stepping", out v) ? v : "0");
                uint eax = (uint)(stepping & 0xF) | (uint)(model & 0xF) << 4 | (uint)Math.Min(family, 0xF) << 8;
                if (family == 6 || family >= 15) eax |= (uint)(model >> 4) << 16;
                if (family >= 15) eax |= (uint)(family - 15) << 20;
                var flags = (c.TryGetValue("flags", out v) ? v : "").Split(' ');
                uint edx = 0;
                for (int bit = 0; bit < 32; bit++) if (EdxFlags[bit] != "" && flags.Contains(EdxFlags[bit])) edx |= 1u << bit;
                return edx.ToString("X8") + eax.ToString("X8");
            }
            Func<string, uint> hex = k => c.TryGetValue(k, out v) ? Convert.ToUInt32(v, v.StartsWith("0x") ? 16 : 10) : 0;
            uint midr = hex("CPU implementer") << 24 | hex("CPU variant") << 20 | 0xFu << 16 | hex("CPU part") << 4 | hex("CPU revision");
            return "00000000" + midr.ToString("X8");
        }
    }

    // The machine's network interfaces (loopback left out); MACAddress as Windows writes it, "00:1A:2B:3C:4D:5E".
    internal class NetworkAdapterConfiguration : WmiClass
    {
        public override string Key { get { return "Index"; } }

        public override IEnumerable<Dictionary<string, object>> Instances()
        {
            uint index = 0;
            foreach (var nic in NetworkInterface.GetAllNetworkInterfaces().OrderBy(n => n.Name))
            {
                if (nic.NetworkInterfaceType == NetworkInterfaceType.Loopback) continue;
                var bytes = nic.GetPhysicalAddress().GetAddressBytes();
                var ips = nic.GetIPProperties().UnicastAddresses.Select(a => a.Address.ToString()).ToArray();
                yield return Props("Index", index++, "Description", nic.Name, "IPEnabled", nic.OperationalStatus == OperationalStatus.Up && ips.Length > 0,
                                   "MACAddress", bytes.Length == 0 ? null : string.Join(":", bytes.Select(b => b.ToString("X2"))),
                                   "IPAddress", ips.Length == 0 ? null : ips);
            }
        }
    }

    // The services registered with the InstallUtil.exe stand-in: one folder per service holding service.conf
    // (Key=Value lines) under $MONO_SERVICES_PATH, else $MONO_REGISTRY_PATH/services, else /var/lib/mono/services.
    internal static class ServiceFolder
    {
        public static string Root()
        {
            var dir = Environment.GetEnvironmentVariable("MONO_SERVICES_PATH");
            if (!string.IsNullOrEmpty(dir)) return dir;
            var reg = Environment.GetEnvironmentVariable("MONO_REGISTRY_PATH");
            return string.IsNullOrEmpty(reg) ? "/var/lib/mono/services" : Path.Combine(reg, "services");
        }

        public static Dictionary<string, string> Read(string dir)
        {
            var conf = Path.Combine(dir, "service.conf");
            if (!File.Exists(conf)) return null;
            var d = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            foreach (var line in File.ReadAllLines(conf))
            {
                int eq = line.IndexOf('=');
                if (eq > 0) d[line.Substring(0, eq).Trim()] = line.Substring(eq + 1).Trim();
            }
            if (!d.ContainsKey("Name")) d["Name"] = Path.GetFileName(dir);
            d["Folder"] = dir;
            return d;
        }

        public static IEnumerable<Dictionary<string, string>> All()
        {
            if (!Directory.Exists(Root())) return Enumerable.Empty<Dictionary<string, string>>();
            return Directory.GetDirectories(Root()).Select(Read).Where(d => d != null).ToList();
        }

        // The service whose Name, or one of whose Aliases, is name.
        public static Dictionary<string, string> Find(string name)
        {
            string aliases;
            return All().FirstOrDefault(d => string.Equals(d["Name"], name, StringComparison.OrdinalIgnoreCase) ||
                                             (d.TryGetValue("Aliases", out aliases) && aliases.Split(';').Any(a => string.Equals(a.Trim(), name, StringComparison.OrdinalIgnoreCase))));
        }

        public static void Set(Dictionary<string, string> service, string key, string value)
        {
            var conf = Path.Combine(service["Folder"], "service.conf");
            var lines = File.ReadAllLines(conf).Where(l => !l.StartsWith(key + "=", StringComparison.OrdinalIgnoreCase)).ToList();
            if (!string.IsNullOrEmpty(value)) lines.Add(key + "=" + value.Replace("\r", " ").Replace("\n", " "));
            File.WriteAllLines(conf, lines);
            service[key] = value;
        }
    }

    internal class Service : WmiClass
    {
        private static readonly string[] ChangeParameters = { "DisplayName", "PathName", "ServiceType", "ErrorControl", "StartMode", "DesktopInteract",
                                                              "StartName", "StartPassword", "LoadOrderGroup", "LoadOrderGroupDependencies", "ServiceDependencies" };
        public override string Key { get { return "Name"; } }

        private static Dictionary<string, object> Describe(Dictionary<string, string> s, string name)
        {
            string v;
            Func<string, string> get = k => s.TryGetValue(k, out v) ? v : "";
            return Props("Name", name, "DisplayName", get("DisplayName") == "" ? name : get("DisplayName"), "Description", get("Description"),
                         "StartName", get("StartName"), "StartMode", get("StartMode") == "" ? "Manual" : get("StartMode"),
                         "PathName", get("Program") != "" ? get("Program") : get("Command"), "DesktopInteract", get("DesktopInteract") == "True");
        }

        public override IEnumerable<Dictionary<string, object>> Instances()
        {
            return ServiceFolder.All().Select(s => Describe(s, s["Name"]));
        }

        public override Dictionary<string, object> Instance(string key)
        {
            var s = ServiceFolder.Find(key);
            return s == null ? null : Describe(s, key);
        }

        public override string[] Parameters(string method)
        {
            if (string.Equals(method, "ChangeStartMode", StringComparison.OrdinalIgnoreCase)) return new[] { "StartMode" };
            if (string.Equals(method, "Change", StringComparison.OrdinalIgnoreCase)) return ChangeParameters;
            return null;
        }

        // Return values as Win32_Service's: 0 done, 5 not stopped/not started (n/a), 21 invalid parameter.
        // The password of Change is not kept: Windows sign-in can't be had here (see the native LogonUser).
        public override uint Invoke(string key, string method, Dictionary<string, object> args)
        {
            var s = ServiceFolder.Find(key);
            if (s == null) throw new ManagementException("Not found");
            object v;
            if (args.TryGetValue("StartMode", out v) && v != null)
            {
                var mode = Convert.ToString(v);
                if (string.Equals(mode, "Automatic", StringComparison.OrdinalIgnoreCase)) mode = "Auto";
                if (!new[] { "Auto", "Manual", "Disabled" }.Contains(mode, StringComparer.OrdinalIgnoreCase)) return 21;
                ServiceFolder.Set(s, "StartMode", mode);
            }
            if (string.Equals(method, "Change", StringComparison.OrdinalIgnoreCase))
            {
                if (args.TryGetValue("DisplayName", out v) && v != null) ServiceFolder.Set(s, "DisplayName", Convert.ToString(v));
                if (args.TryGetValue("DesktopInteract", out v) && v != null) ServiceFolder.Set(s, "DesktopInteract", Convert.ToBoolean(v) ? "True" : "");
                if (args.TryGetValue("StartName", out v) && v != null)
                {
                    var account = Convert.ToString(v);
                    ServiceFolder.Set(s, "StartName", string.Equals(account, "LocalSystem", StringComparison.OrdinalIgnoreCase) ? "LocalSystem" : account);
                }
            }
            return 0;
        }
    }

    // Linux has no drive letters: the parts pass the first two characters of a path ("C:" on Windows, "/v" of
    // "/var/tmp/docs" here). A device id "X:" is no drive here (not found); one starting with "/" answers for
    // the file system holding the nearest existing folder of that prefix.
    internal class LogicalDisk : WmiClass
    {
        public override string Key { get { return "DeviceID"; } }

        public override IEnumerable<Dictionary<string, object>> Instances()
        {
            return Mounts().Select(m => Describe(m.Item1, m));
        }

        public override Dictionary<string, object> Instance(string key)
        {
            if (string.IsNullOrEmpty(key) || key[0] != '/') return null;
            var dir = key;
            while (!Directory.Exists(dir)) dir = Path.GetDirectoryName(dir) ?? "/";
            var full = Path.GetFullPath(dir).TrimEnd('/') + "/";
            var mount = Mounts().Where(m => full.StartsWith(m.Item1.TrimEnd('/') + "/")).OrderByDescending(m => m.Item1.Length).FirstOrDefault();
            return mount == null ? null : Describe(key, mount);
        }

        private static List<Tuple<string, string, string>> Mounts()
        {
            return File.ReadAllLines("/proc/mounts").Select(l => l.Split(' ')).Where(f => f.Length > 2)
                       .Select(f => Tuple.Create(f[1].Replace("\\040", " "), f[2], f[0])).ToList();
        }

        private static Dictionary<string, object> Describe(string id, Tuple<string, string, string> mount)
        {
            var fs = mount.Item2;
            uint type = 3;                                                        // Local Disk
            if (new[] { "nfs", "nfs4", "cifs", "smb3", "smbfs", "fuse.sshfs", "9p" }.Contains(fs)) type = 4;   // Network Drive
            else if (fs == "iso9660" || fs == "udf") type = 5;                   // Compact Disc
            else if (fs == "tmpfs" || fs == "ramfs") type = 6;                   // RAM Disk
            else if (mount.Item1.StartsWith("/media/") || mount.Item1.StartsWith("/run/media/")) type = 2;    // Removable Disk
            return Props("DeviceID", id, "DriveType", type, "FileSystem", fs, "ProviderName", type == 4 ? mount.Item3 : null);
        }
    }

    internal class OperatingSystem : WmiClass
    {
        public override string Key { get { return "Name"; } }

        public override IEnumerable<Dictionary<string, object>> Instances()
        {
            var caption = "Linux";
            if (File.Exists("/etc/os-release"))
                foreach (var line in File.ReadAllLines("/etc/os-release"))
                    if (line.StartsWith("PRETTY_NAME=")) caption = line.Substring(12).Trim('"');
            var rootDevice = File.ReadAllLines("/proc/mounts").Select(l => l.Split(' ')).Where(f => f.Length > 1 && f[1] == "/").Select(f => f[0]).LastOrDefault();
            // Name as Windows writes it: caption|system folder|boot device
            yield return Props("Name", caption + "|/|" + rootDevice, "Caption", caption, "Version", Environment.OSVersion.Version.ToString(),
                               "CSName", Environment.MachineName, "OSArchitecture", Environment.Is64BitOperatingSystem ? "64-bit" : "32-bit");
        }
    }

    internal class ComputerSystem : WmiClass
    {
        public override string Key { get { return "Name"; } }

        public override IEnumerable<Dictionary<string, object>> Instances()
        {
            var domain = IPGlobalProperties.GetIPGlobalProperties().DomainName;
            bool member = !string.IsNullOrEmpty(domain) && domain != "(none)";
            // DomainRole: 2 standalone server, 3 member server
            yield return Props("Name", Environment.MachineName, "Domain", member ? domain : "WORKGROUP", "PartOfDomain", member, "DomainRole", (ushort)(member ? 3 : 2));
        }
    }

    // Win32_Directory.UnCompress: clears the compression attribute of the folder tree (chattr -R -c).
    internal class DirectoryClass : WmiClass
    {
        public override string Key { get { return "Name"; } }
        public override IEnumerable<Dictionary<string, object>> Instances() { throw new ManagementException("Not supported"); }

        public override Dictionary<string, object> Instance(string key)
        {
            var dir = key.Replace('\\', '/');
            return Directory.Exists(dir) ? Props("Name", key, "Path", dir, "Compressed", false) : null;
        }

        public override string[] Parameters(string method)
        {
            return string.Equals(method, "UnCompress", StringComparison.OrdinalIgnoreCase) ? new string[0] : null;
        }

        public override uint Invoke(string key, string method, Dictionary<string, object> args)
        {
            var psi = new ProcessStartInfo("chattr", "-R -c \"" + key.Replace('\\', '/') + "\"") { UseShellExecute = false, RedirectStandardError = true };
            using (var p = Process.Start(psi))
            {
                p.StandardError.ReadToEnd();
                p.WaitForExit();
                return p.ExitCode == 0 ? 0u : 8u;   // 8: unspecified failure
            }
        }
    }

    // SQL Server's root\Microsoft\SqlServer\ComputerManagement10 FilestreamSettings (key InstanceName): an
    // instance is one whose service MSSQL$<instance> is registered. EnableFilestream records its arguments in
    // <services folder>/MSSQL$<instance>/FilestreamSettings.conf (EnableFilestream=True, AccessLevel=, ShareName=)
    // for the SQL Server stand-in.
    internal class FilestreamSettings : WmiClass
    {
        public override string Key { get { return "InstanceName"; } }
        public override IEnumerable<Dictionary<string, object>> Instances() { throw new ManagementException("Not supported"); }

        private static string ConfFile(string instance)
        {
            var s = ServiceFolder.Find("MSSQL$" + instance);
            return s == null ? null : Path.Combine(s["Folder"], "FilestreamSettings.conf");
        }

        public override Dictionary<string, object> Instance(string key)
        {
            var conf = ConfFile(key);
            if (conf == null) return null;
            var d = Props("InstanceName", key, "AccessLevel", 0u, "ShareName", "");
            if (File.Exists(conf))
                foreach (var line in File.ReadAllLines(conf))
                {
                    int eq = line.IndexOf('=');
                    if (eq <= 0) continue;
                    var name = line.Substring(0, eq);
                    if (name == "AccessLevel") d[name] = uint.Parse(line.Substring(eq + 1));
                    else if (name == "ShareName") d[name] = line.Substring(eq + 1);
                }
            return d;
        }

        public override string[] Parameters(string method)
        {
            return string.Equals(method, "EnableFilestream", StringComparison.OrdinalIgnoreCase) ? new[] { "AccessLevel", "ShareName" } : null;
        }

        public override uint Invoke(string key, string method, Dictionary<string, object> args)
        {
            object level, share;
            args.TryGetValue("AccessLevel", out level);
            args.TryGetValue("ShareName", out share);
            uint accessLevel = Convert.ToUInt32(level ?? 0);
            if (accessLevel > 3) return 0x80070057;   // E_INVALIDARG
            File.WriteAllLines(ConfFile(key), new[] { "EnableFilestream=" + (accessLevel > 0 ? "True" : "False"), "AccessLevel=" + accessLevel, "ShareName=" + share });
            return 0;
        }
    }
}
