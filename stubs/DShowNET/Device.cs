// Stand-in for the device enumeration of the DirectShow wrapper DShowNET (namespace DShowNET.Device).
// It lists the stand-in's own capture devices and compressors (DShowNET.Helper.DeviceCatalog).
using System;
using System.Collections;
using System.Runtime.InteropServices;
using DShowNET.Helper;
using IEnumMoniker = System.Runtime.InteropServices.ComTypes.IEnumMoniker;
using IMoniker = System.Runtime.InteropServices.ComTypes.IMoniker;

namespace DShowNET.Device
{
    /// <summary>A device of a filter category: its friendly name and the moniker that creates it.</summary>
    public class DsDevice
    {
        public string Name;
        public IMoniker Mon;

        public DsDevice(IMoniker mon, string name)
        {
            Mon = mon;
            Name = name;
        }
    }

    public static class DsDev
    {
        /// <summary>Adds the devices of a category to the list; false when there is none.</summary>
        public static bool GetDevicesOfCat(Guid category, ref ArrayList devs)
        {
            foreach (DeviceMoniker moniker in DeviceCatalog.Of(category))
                devs.Add(new DsDevice(moniker, moniker.FriendlyName));
            return devs.Count > 0;
        }
    }

    [Guid("29840822-5B84-11D0-BD3B-00A0C911CE86")]
    public interface ICreateDevEnum
    {
        int CreateClassEnumerator(ref Guid pType, ref IEnumMoniker ppEnumMoniker, int dwFlags);
    }

    [Guid("55272A00-42CB-11CE-8135-00AA004BB851")]
    public interface IPropertyBag
    {
        int Read(string pszPropName, ref object pVar, IntPtr pErrorLog);
    }
}
