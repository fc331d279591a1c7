// Stand-in for WMI (System.Management): Windows' instrumentation service, which Mono does not implement.
// A query names its class after FROM: Win32_SerialPort lists this machine's serial ports (DeviceID and
// PNPDeviceID are the port's name, Caption "Port série (name)"); any other class has no instance here.
// Device insertion and removal events never arrive.
using System.Collections;
using System.Collections.Generic;
using System.IO.Ports;
using System.Text.RegularExpressions;

namespace System.Management
{
    public class ManagementBaseObject
    {
        readonly Dictionary<string, object> proprietes = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
        internal ManagementBaseObject() { }

        public object this[string propertyName]
        {
            // A property that was never set gives null here, whereas System.Management throws a
            // ManagementException for a property name the object does not have.
            get { object valeur; return proprietes.TryGetValue(propertyName, out valeur) ? valeur : null; }
            set { proprietes[propertyName] = value; }
        }
    }

    public class ManagementObject : ManagementBaseObject { }

    public class ManagementObjectCollection : IEnumerable
    {
        readonly List<ManagementBaseObject> objets;
        internal ManagementObjectCollection(List<ManagementBaseObject> objets) { this.objets = objets; }
        public IEnumerator GetEnumerator() { return objets.GetEnumerator(); }
    }

    public class ManagementObjectSearcher
    {
        readonly string classe;

        public ManagementObjectSearcher(string queryString)
        {
            classe = Regex.Match(queryString, @"\bFROM\s+(\w+)", RegexOptions.IgnoreCase).Groups[1].Value;
        }

        public ManagementObjectCollection Get()
        {
            var objets = new List<ManagementBaseObject>();
            if (string.Equals(classe, "Win32_SerialPort", StringComparison.OrdinalIgnoreCase))
            {
                foreach (string nom in SerialPort.GetPortNames())
                {
                    var port = new ManagementObject();
                    port["DeviceID"] = nom;
                    port["PNPDeviceID"] = nom;
                    port["Caption"] = "Port série (" + nom + ")";
                    objets.Add(port);
                }
            }
            return new ManagementObjectCollection(objets);
        }
    }

    public class WqlEventQuery
    {
        public WqlEventQuery(string queryOrEventClassName) { }
    }

    public class EventWatcherOptions
    {
        public TimeSpan Timeout { get; set; }
    }

    public class EventArrivedEventArgs : EventArgs
    {
        public ManagementBaseObject NewEvent { get; private set; }
    }

    public delegate void EventArrivedEventHandler(object sender, EventArrivedEventArgs e);

    public class ManagementEventWatcher
    {
        public ManagementEventWatcher(WqlEventQuery query) { Options = new EventWatcherOptions(); }
        public EventWatcherOptions Options { get; set; }
        public event EventArrivedEventHandler EventArrived;
        public void Start() { }
    }
}
