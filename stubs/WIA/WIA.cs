// Stand-in for WIA (Windows Image Acquisition), the scanner library that 001's frmPJScor drives. A scanner
// is a device and there is none here: the device manager lists no device, and choosing a scanner fails the
// way WIA does when none is connected (WIA_S_NO_DEVICE_AVAILABLE, 0x80210015), which frmPJScor reports to
// the user. Only the members frmPJScor calls; see the README's Stand-ins section.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Runtime.CompilerServices;

namespace WIA
{
    public enum WiaDeviceType
    {
        UnspecifiedDeviceType = 0,
        ScannerDeviceType = 1,
        CameraDeviceType = 2,
        VideoDeviceType = 3
    }

    public static class FormatID
    {
        public const string wiaFormatPNG = "PNG";
    }

    public class Property
    {
        public int PropertyID { get; set; }
        public string Name { get; set; }
        public object Value { get; set; }
    }

    public interface IProperties : IEnumerable
    {
        int Count { get; }
    }

    public class Properties : IProperties
    {
        private readonly List<Property> items = new List<Property>();
        public int Count => items.Count;
        public IEnumerator GetEnumerator() => items.GetEnumerator();
    }

    public class Item
    {
        public Properties Properties { get; } = new Properties();
    }

    public class Items : IEnumerable
    {
        private readonly List<Item> items = new List<Item>();
        public int Count => items.Count;

        /// <summary>1-based, as WIA collections are.</summary>
        [IndexerName("Item")]
        public Item this[object index] => items[Convert.ToInt32(index) - 1];

        public IEnumerator GetEnumerator() => items.GetEnumerator();
    }

    public class Device
    {
        public string DeviceID { get; set; }
        public Properties Properties { get; } = new Properties();
        public Items Items { get; } = new Items();
    }

    public class DeviceInfo
    {
        public string DeviceID { get; set; }
        public Properties Properties { get; } = new Properties();
        public Device Connect() => new Device { DeviceID = DeviceID };
    }

    public class DeviceInfos : IEnumerable
    {
        private readonly List<DeviceInfo> items = new List<DeviceInfo>();
        public int Count => items.Count;
        public IEnumerator GetEnumerator() => items.GetEnumerator();
    }

    public class DeviceManager
    {
        public DeviceInfos DeviceInfos { get; } = new DeviceInfos();
    }

    public class Vector
    {
        public byte[] BinaryData { get; set; }
    }

    public class ImageFile
    {
        public Vector FileData { get; set; }
    }

    public class CommonDialog
    {
        private const string NoDevice = "Aucun périphérique WIA n'est disponible (0x80210015).";

        public Device ShowSelectDevice(WiaDeviceType DeviceType = WiaDeviceType.UnspecifiedDeviceType, bool AlwaysSelectDevice = false, bool CancelError = false)
        {
            throw new InvalidOperationException(NoDevice);
        }

        public ImageFile ShowTransfer(Item Item, string FormatID = WIA.FormatID.wiaFormatPNG, bool CancelError = false)
        {
            throw new InvalidOperationException(NoDevice);
        }
    }
}
