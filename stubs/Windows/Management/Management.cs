// Stands in for System.Management (WMI), whose Mono build throws NotImplementedException. Only the types and
// members the parts call, in the namespace System.Management, in an assembly of another name (Windows.Management)
// so that it never meets the framework's System.Management in the GAC; the parts reference it instead of that.
// The WMI classes the parts ask for are answered from this machine in Classes.cs.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;

namespace System.Management
{
    public class ManagementException : Exception
    {
        public ManagementException(string message) : base(message) { }
    }

    public class ManagementPath
    {
        public ManagementPath(string path) { Path = path; }
        public string Path { get; set; }
        public override string ToString() { return Path; }
    }

    public class ObjectQuery
    {
        public ObjectQuery(string query) { QueryString = query; }
        public string QueryString { get; set; }
    }

    public class SelectQuery : ObjectQuery
    {
        public SelectQuery(string query) : base(query) { }
    }

    public class InvokeMethodOptions { }

    public class PropertyData
    {
        private readonly ManagementBaseObject owner;
        internal PropertyData(ManagementBaseObject owner, string name) { this.owner = owner; Name = name; }
        public string Name { get; private set; }
        public object Value { get { return owner[Name]; } set { owner[Name] = value; } }
    }

    public class PropertyDataCollection : IEnumerable
    {
        private readonly ManagementBaseObject owner;
        internal PropertyDataCollection(ManagementBaseObject owner) { this.owner = owner; }
        public PropertyData this[string propertyName]
        {
            get
            {
                var values = owner.Values();
                var name = values.Keys.FirstOrDefault(k => string.Equals(k, propertyName, StringComparison.OrdinalIgnoreCase));
                if (name == null) throw new ManagementException("Not found");
                return new PropertyData(owner, name);
            }
        }
        public int Count { get { return owner.Values().Count; } }
        public IEnumerator GetEnumerator() { return owner.Values().Keys.Select(k => new PropertyData(owner, k)).ToList().GetEnumerator(); }
    }

    public class ManagementBaseObject : IDisposable
    {
        internal Dictionary<string, object> values;
        internal ManagementBaseObject(Dictionary<string, object> values) { this.values = values; }

        internal virtual Dictionary<string, object> Values() { return values; }

        public PropertyDataCollection Properties { get { return new PropertyDataCollection(this); } }

        public object this[string propertyName]
        {
            get
            {
                object value;
                if (!Values().TryGetValue(propertyName, out value)) throw new ManagementException("Not found");
                return value;
            }
            set
            {
                if (!Values().ContainsKey(propertyName)) throw new ManagementException("Not found");
                Values()[propertyName] = value;
            }
        }

        public void Dispose() { }
    }

    public class ManagementObject : ManagementBaseObject
    {
        private readonly string path;
        private WmiClass wmiClass;
        private string key;

        public ManagementObject(string path) : base(null) { this.path = path; }
        public ManagementObject(ManagementPath path) : this(path.Path) { }
        internal ManagementObject(WmiClass wmiClass, Dictionary<string, object> values) : base(values)
        {
            this.wmiClass = wmiClass;
            key = Convert.ToString(values[wmiClass.Key]);
        }

        // An object path: [\\server][\namespace:]Class.Key="value" or Class="value" (the class's one key).
        private static readonly Regex PathPattern = new Regex(
            @"^(?:\\\\[^\\]+)?(?:\\?(?<ns>[^:]*):)?(?<class>\w+)(?:\.(?<prop>\w+))?=(?<q>['""])(?<value>.*)\k<q>$", RegexOptions.Singleline);

        public void Get()
        {
            if (values != null) { values = wmiClass.Instance(key); if (values == null) throw new ManagementException("Not found"); return; }
            var m = PathPattern.Match(path ?? "");
            if (!m.Success) throw new ManagementException("Invalid object path");
            wmiClass = WmiClass.Named(m.Groups["class"].Value);
            if (wmiClass == null) throw new ManagementException("Invalid class");
            if (m.Groups["prop"].Success && !string.Equals(m.Groups["prop"].Value, wmiClass.Key, StringComparison.OrdinalIgnoreCase))
                throw new ManagementException("Invalid object path");
            key = m.Groups["value"].Value.Replace("\\\\", "\\").Replace("\\\"", "\"");
            values = wmiClass.Instance(key);
            if (values == null) throw new ManagementException("Not found");
        }

        internal override Dictionary<string, object> Values()
        {
            if (values == null) Get();
            return values;
        }

        public ManagementBaseObject GetMethodParameters(string methodName)
        {
            Values();
            var names = wmiClass.Parameters(methodName);
            if (names == null) throw new ManagementException("Method not found");
            return new ManagementBaseObject(names.ToDictionary(n => n, n => (object)null, StringComparer.OrdinalIgnoreCase));
        }

        public object InvokeMethod(string methodName, object[] args)
        {
            var inParams = GetMethodParameters(methodName);
            var names = wmiClass.Parameters(methodName);
            for (int i = 0; args != null && i < args.Length && i < names.Length; i++) inParams.values[names[i]] = args[i];
            return InvokeMethod(methodName, inParams, null)["ReturnValue"];
        }

        public ManagementBaseObject InvokeMethod(string methodName, ManagementBaseObject inParameters, InvokeMethodOptions options)
        {
            Values();
            var args = inParameters == null ? new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase) : inParameters.values;
            uint result = wmiClass.Invoke(key, methodName, args);
            values = wmiClass.Instance(key) ?? values;
            return new ManagementBaseObject(new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase) { { "ReturnValue", result } });
        }
    }

    public class ManagementClass : ManagementObject
    {
        private readonly string className;
        public ManagementClass(string path) : base(path) { className = path; }

        public ManagementObjectCollection GetInstances()
        {
            var wmiClass = WmiClass.Named(className);
            if (wmiClass == null) throw new ManagementException("Not found");
            return new ManagementObjectCollection(wmiClass.Instances().Select(v => new ManagementObject(wmiClass, v)).ToList());
        }
    }

    public class ManagementObjectCollection : IEnumerable, IDisposable
    {
        private readonly List<ManagementObject> items;
        internal ManagementObjectCollection(List<ManagementObject> items) { this.items = items; }
        public int Count { get { return items.Count; } }
        public ManagementObjectEnumerator GetEnumerator() { return new ManagementObjectEnumerator(items); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
        public void Dispose() { }

        public class ManagementObjectEnumerator : IEnumerator, IDisposable
        {
            private readonly List<ManagementObject> items;
            private int index = -1;
            internal ManagementObjectEnumerator(List<ManagementObject> items) { this.items = items; }
            public ManagementBaseObject Current { get { return items[index]; } }
            object IEnumerator.Current { get { return Current; } }
            public bool MoveNext() { return ++index < items.Count; }
            public void Reset() { index = -1; }
            public void Dispose() { }
        }
    }

    public class ManagementObjectSearcher : IDisposable
    {
        private readonly string query;
        public ManagementObjectSearcher(string queryString) { query = queryString; }
        public ManagementObjectSearcher(ObjectQuery query) : this(query.QueryString) { }

        // WQL as the parts send it: SELECT * | a, b FROM Class [WHERE prop = 'value']
        private static readonly Regex Wql = new Regex(
            @"^\s*select\s+(?<props>.+?)\s+from\s+(?<class>\w+)(?:\s+where\s+(?<prop>\w+)\s*=\s*(?<q>['""])(?<value>.*)\k<q>)?\s*$",
            RegexOptions.IgnoreCase | RegexOptions.Singleline);

        public ManagementObjectCollection Get()
        {
            var m = Wql.Match(query ?? "");
            if (!m.Success) throw new ManagementException("Invalid query");
            var wmiClass = WmiClass.Named(m.Groups["class"].Value);
            if (wmiClass == null) throw new ManagementException("Invalid class");
            var found = new List<ManagementObject>();
            foreach (var all in wmiClass.Instances())
            {
                if (m.Groups["prop"].Success)
                {
                    object v;
                    if (!all.TryGetValue(m.Groups["prop"].Value, out v)) throw new ManagementException("Invalid query");
                    if (!string.Equals(Convert.ToString(v), m.Groups["value"].Value, StringComparison.OrdinalIgnoreCase)) continue;
                }
                var props = m.Groups["props"].Value.Trim();
                var picked = props == "*" ? all : all.Where(kv => kv.Key == wmiClass.Key || props.Split(',').Any(p => string.Equals(p.Trim(), kv.Key, StringComparison.OrdinalIgnoreCase)))
                                                     .ToDictionary(kv => kv.Key, kv => kv.Value, StringComparer.OrdinalIgnoreCase);
                found.Add(new ManagementObject(wmiClass, picked));
            }
            return new ManagementObjectCollection(found);
        }

        public void Dispose() { }
    }
}
