// Stand-in for System.Management (WMI's Win32_Process), which Mono leaves unimplemented: only the
// members that LanmeNo's Form1 calls, answered from this machine's own process table (/proc).
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;

namespace System.Management
{
    public class PropertyData
    {
        public object Value;
    }

    public class ManagementBaseObject
    {
        public readonly Dictionary<string, PropertyData> Properties = new Dictionary<string, PropertyData>();

        /// <summary>
        /// A missing name throws KeyNotFoundException here, whereas System.Management throws
        /// ManagementException.
        /// </summary>
        public object this[string name] => Properties[name].Value;
    }

    public class ManagementObject : ManagementBaseObject
    {
        [DllImport("libc")]
        static extern int readlink(string path, byte[] buffer, int size);

        // The Win32_Process of a running process.
        internal ManagementObject(int pid)
        {
            var buffer = new byte[4096];
            int length = readlink("/proc/" + pid + "/exe", buffer, buffer.Length);
            string path = length > 0 ? Encoding.UTF8.GetString(buffer, 0, length) : null;
            Properties["Name"] = new PropertyData { Value = Path.GetFileName(path) };
            Properties["ExecutablePath"] = new PropertyData { Value = path };
            Properties["ProcessID"] = new PropertyData { Value = pid };
        }

        internal static IEnumerable<int> Ids() => Directory.GetDirectories("/proc").Select(Path.GetFileName).Where(name => name.All(char.IsDigit)).Select(int.Parse);

        internal static int ParentId(int pid)
        {
            try
            {
                string stat = File.ReadAllText("/proc/" + pid + "/stat");
                return int.Parse(stat.Substring(stat.LastIndexOf(')') + 2).Split(' ')[1]);
            }
            catch (IOException)
            {
                return -1;
            }
        }
    }

    public class ManagementObjectCollection : List<ManagementObject>
    {
    }

    // Answers "... From Win32_Process Where ParentProcessID=<pid>".
    public class ManagementObjectSearcher
    {
        readonly int parentId;

        /// <summary>
        /// Only the ParentProcessID number is read; a query without one throws FormatException
        /// here, whereas the library searcher accepts any WQL query.
        /// </summary>
        public ManagementObjectSearcher(string query)
        {
            parentId = int.Parse(Regex.Match(query, @"ParentProcessID\s*=\s*(\d+)", RegexOptions.IgnoreCase).Groups[1].Value);
        }

        public ManagementObjectCollection Get()
        {
            var children = new ManagementObjectCollection();
            children.AddRange(ManagementObject.Ids().Where(pid => ManagementObject.ParentId(pid) == parentId).Select(pid => new ManagementObject(pid)));
            return children;
        }
    }

    public class EventArrivedEventArgs : EventArgs
    {
        public ManagementBaseObject NewEvent { get; internal set; }
    }

    public delegate void EventArrivedEventHandler(object sender, EventArrivedEventArgs e);

    // Watches "__InstanceCreationEvent WITHIN <seconds> ... ISA 'Win32_Process'" on this machine.
    public class ManagementEventWatcher
    {
        readonly double seconds;

        public event EventArrivedEventHandler EventArrived;

        /// <summary>
        /// The scope is ignored and the class filter in the query is not checked, so every new
        /// process on this machine is reported.
        /// </summary>
        public ManagementEventWatcher(string scope, string query)
        {
            seconds = double.Parse(Regex.Match(query, @"WITHIN\s+([\d.]+)", RegexOptions.IgnoreCase).Groups[1].Value, Globalization.CultureInfo.InvariantCulture);
        }

        public void Start()
        {
            var known = new HashSet<int>(ManagementObject.Ids());
            new Thread(() =>
            {
                while (true)
                {
                    Thread.Sleep(TimeSpan.FromSeconds(seconds));
                    var now = new HashSet<int>(ManagementObject.Ids());
                    foreach (int pid in now.Except(known))
                    {
                        var created = new ManagementBaseObject();
                        created.Properties["TargetInstance"] = new PropertyData { Value = new ManagementObject(pid) };
                        EventArrived?.Invoke(this, new EventArrivedEventArgs { NewEvent = created });
                    }
                    known = now;
                }
            }) { IsBackground = true }.Start();
        }
    }
}
