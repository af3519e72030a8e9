// Stand-in for WMI (System.Management) as far as its Win32_Service class goes: the query of
// services by name, and the methods Create, Delete and Change, on the services that ServiceStore
// records. Method results carry the Win32_Service return codes (0 success).
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using Microsoft.Win32;

namespace ServiceRegistry
{
    public class SelectQuery
    {
        public readonly string QueryString;
        public SelectQuery(string query) { QueryString = query; }
    }

    public class ManagementPath
    {
        public readonly string Path;
        public ManagementPath(string path) { Path = path; }
    }

    /// <summary>A set of named values: method parameters, method results or the properties of a service.</summary>
    public class ManagementBaseObject
    {
        private readonly Dictionary<string, object> m_values = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);

        public object this[string name]
        {
            // An unknown name gives null here, where WMI throws a ManagementException.
            get { object value; return m_values.TryGetValue(name, out value) ? value : null; }
            set { m_values[name] = value; }
        }
    }

    /// <summary>A Win32_Service instance (its properties read when it is made) or, as ManagementClass, the class.</summary>
    public class ManagementObject : ManagementBaseObject, IDisposable
    {
        public const int SUCCESS = 0, SERVICE_EXISTS = 23, SERVICE_NOT_FOUND = 25;
        private readonly string m_name;

        protected ManagementObject() { }

        /// <summary>A path of the form Win32_Service.Name='name', quotes and backslashes escaped with a backslash.</summary>
        public ManagementObject(ManagementPath path)
        {
            // Only the name is kept, so every property reads null here, unlike WMI, which loads
            // the named instance.
            Match m = Regex.Match(path.Path, @"^Win32_Service\.Name\s*=\s*'((?:[^'\\]|\\.)*)'$", RegexOptions.IgnoreCase);
            if (!m.Success) throw new ArgumentException("Not a Win32_Service path: " + path.Path);
            m_name = Regex.Replace(m.Groups[1].Value, @"\\(.)", "$1");
        }

        internal ManagementObject(ServiceRecord service)
        {
            m_name = service.Name;
            this["Name"] = service.Name;
            this["DisplayName"] = service.DisplayName;
            this["PathName"] = service.PathName;
            this["StartMode"] = service.StartMode;
            this["StartName"] = service.StartName;
            this["State"] = new[] { "", "Stopped", "Start Pending", "Stop Pending", "Running" }[ServiceStore.State(service)];
            this["Description"] = Registry.GetValue(@"HKEY_LOCAL_MACHINE\" + ServiceStore.SERVICES + service.Name, "description", null);
        }

        /// <summary>
        /// The method name is ignored and the set is empty, unlike WMI, which gives the method's
        /// declared parameters.
        /// </summary>
        public ManagementBaseObject GetMethodParameters(string method) { return new ManagementBaseObject(); }

        /// <summary>Create (on the class), Delete and Change (on an instance); parameters left null keep their value.</summary>
        public ManagementBaseObject InvokeMethod(string method, ManagementBaseObject inParams, object options)
        {
            bool done;
            switch (method.ToLowerInvariant())
            {
                case "create":
                    // Only these five are read; others that WMI accepts, such as StartPassword,
                    // are dropped.
                    done = ServiceStore.Create(new ServiceRecord
                    {
                        Name = (string)inParams["Name"], DisplayName = (string)inParams["DisplayName"], PathName = (string)inParams["PathName"],
                        StartMode = (string)inParams["StartMode"], StartName = (string)inParams["StartName"]
                    });
                    break;
                case "delete":
                    done = ServiceStore.Delete(m_name);
                    break;
                case "change":
                    // Only DisplayName and StartName change here; WMI also applies PathName,
                    // StartMode and others.
                    done = ServiceStore.Change(m_name, r =>
                    {
                        if (inParams["DisplayName"] != null) r.DisplayName = (string)inParams["DisplayName"];
                        if (inParams["StartName"] != null) r.StartName = ServiceStore.Account((string)inParams["StartName"]);
                    });
                    break;
                default:
                    throw new NotSupportedException("Win32_Service has no method " + method);
            }
            ManagementBaseObject result = new ManagementBaseObject();
            // Boxed as int here; WMI gives a UInt32.
            result["ReturnValue"] = done ? SUCCESS : method.ToLowerInvariant() == "create" ? SERVICE_EXISTS : SERVICE_NOT_FOUND;
            return result;
        }

        public void Dispose() { }
    }

    public class ManagementClass : ManagementObject
    {
        public ManagementClass(string className)
        {
            // Any class but Win32_Service throws here, unlike WMI.
            if (!className.Equals("Win32_Service", StringComparison.OrdinalIgnoreCase)) throw new NotSupportedException("No WMI class " + className);
        }
    }

    public class ManagementObjectCollection : List<ManagementObject> { }

    public class ManagementObjectSearcher : IDisposable
    {
        private readonly SelectQuery m_query;

        public ManagementObjectSearcher(SelectQuery query) { m_query = query; }

        /// <summary>The services of "select ... from Win32_Service [where name = 'name']".</summary>
        public ManagementObjectCollection Get()
        {
            Match m = Regex.Match(m_query.QueryString, @"\bfrom\s+Win32_Service(?:\s+where\s+name\s*=\s*'((?:[^'\\]|\\.)*)')?\s*$", RegexOptions.IgnoreCase);
            if (!m.Success) throw new NotSupportedException("Unsupported query: " + m_query.QueryString);
            string name = m.Groups[1].Success ? Regex.Replace(m.Groups[1].Value, @"\\(.)", "$1") : null;
            ManagementObjectCollection found = new ManagementObjectCollection();
            found.AddRange(ServiceStore.All().Where(r => name == null || r.Name.Equals(name, StringComparison.OrdinalIgnoreCase)).Select(r => new ManagementObject(r)));
            return found;
        }

        public void Dispose() { }
    }
}
