// WMI stand-in for System.Management (Mono's throws NotImplementedException from GetInstances).
// Only Win32_NetworkAdapterConfiguration is answered, from this machine's network interfaces
// (System.Net.NetworkInformation), with the two properties the VB client reads.

using System.Collections;
using System.Collections.Generic;
using System.Net.NetworkInformation;
using System.Net.Sockets;

namespace System.Management
{
    public class ManagementClass
    {
        private readonly string path;

        public ManagementClass(string path)
        {
            this.path = path;
        }

        /// <summary>
        /// One object per interface with a MAC address (so loopback is left out, as on Windows):
        /// IPEnabled is a Boolean, true when the interface is up and has an IPv4 address;
        /// MacAddress reads like 00:1A:2B:3C:4D:5E.
        /// </summary>
        public ManagementObjectCollection GetInstances()
        {
            if (path != "Win32_NetworkAdapterConfiguration")
            {
                throw new NotSupportedException("The WMI stand-in answers only Win32_NetworkAdapterConfiguration, not " + path + ".");
            }

            List<ManagementObject> objects = new List<ManagementObject>();
            foreach (NetworkInterface nic in NetworkInterface.GetAllNetworkInterfaces())
            {
                byte[] mac = nic.GetPhysicalAddress().GetAddressBytes();
                if (nic.NetworkInterfaceType == NetworkInterfaceType.Loopback || mac.Length == 0)
                {
                    continue;
                }

                bool hasIPv4 = false;
                foreach (UnicastIPAddressInformation address in nic.GetIPProperties().UnicastAddresses)
                {
                    hasIPv4 |= address.Address.AddressFamily == AddressFamily.InterNetwork;
                }

                Dictionary<string, object> properties = new Dictionary<string, object>();
                properties["IPEnabled"] = nic.OperationalStatus == OperationalStatus.Up && hasIPv4;
                properties["MacAddress"] = BitConverter.ToString(mac).Replace('-', ':');
                objects.Add(new ManagementObject(properties));
            }
            return new ManagementObjectCollection(objects);
        }
    }

    public class ManagementObjectCollection : IEnumerable
    {
        private readonly List<ManagementObject> objects;

        internal ManagementObjectCollection(List<ManagementObject> objects)
        {
            this.objects = objects;
        }

        public int Count
        {
            get { return objects.Count; }
        }

        public IEnumerator GetEnumerator()
        {
            return objects.GetEnumerator();
        }
    }

    public class ManagementObject : IDisposable
    {
        private readonly Dictionary<string, object> properties;

        internal ManagementObject(Dictionary<string, object> properties)
        {
            this.properties = properties;
        }

        public object this[string propertyName]
        {
            get { return properties[propertyName]; }
        }

        public void Dispose()
        {
        }
    }
}
