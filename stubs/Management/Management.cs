// Stand-in for System.Management (WMI), which Mono does not implement (NotImplementedException).
// Only what the Cashier calls: the query "Select * From Win32_BaseBoard" and the board's
// "SerialNumber", read from the serial the OS exposes (/sys/class/dmi/id/board_serial on Linux).
// Where that can't be read (missing, or root-only), the serial is this machine's own identity that
// the OS exposes to every user, /etc/machine-id. Where neither can be read, the query finds no
// object, as WMI does on a machine with no board entry.
using System.Collections.Generic;
using System.IO;

namespace System.Management
{
    public class ManagementObjectSearcher
    {
        const string BoardSerialFile = "/sys/class/dmi/id/board_serial";
        const string MachineIdFile = "/etc/machine-id";
        readonly string queryString;

        public ManagementObjectSearcher(string queryString)
        {
            this.queryString = queryString;
        }

        public IEnumerable<ManagementObject> Get()
        {
            if (queryString.IndexOf("Win32_BaseBoard", StringComparison.OrdinalIgnoreCase) < 0)
                throw new NotSupportedException(queryString);
            string serial = Read(BoardSerialFile);
            if (string.IsNullOrEmpty(serial))
                serial = Read(MachineIdFile);
            if (!string.IsNullOrEmpty(serial))
                yield return new ManagementObject(new Dictionary<string, object> { { "SerialNumber", serial } });
        }

        static string Read(string path)
        {
            try
            {
                return File.ReadAllText(path).Trim();
            }
            catch (Exception)
            {
                return null;
            }
        }
    }

    public class ManagementObject
    {
        readonly Dictionary<string, object> properties;

        internal ManagementObject(Dictionary<string, object> properties)
        {
            this.properties = properties;
        }

        public object this[string propertyName]
        {
            get { return properties[propertyName]; }
        }
    }
}
