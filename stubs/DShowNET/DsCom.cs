// Stand-in for the few COM runtime calls that AsfStream makes (Type.GetTypeFromCLSID with
// Activator.CreateInstance, Marshal.BindToMoniker, Marshal.ReleaseComObject, and ole32's CoCreateInstance,
// olepro32's OleCreatePropertyFrame and quartz's AMGetErrorText): Mono has no COM, so they create,
// show and describe the DirectShow stand-in's own objects.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Text;
using System.Windows.Forms;
using DShowNET.Helper;

namespace DShowNET
{
    public static class DsCom
    {
        private static readonly Dictionary<Guid, Type> s_Classes = new Dictionary<Guid, Type>
        {
            { Clsid.FilterGraph, typeof(FilterGraph) },
            { Clsid.CaptureGraphBuilder2, typeof(CaptureGraphBuilder) },
            { Clsid.SystemDeviceEnum, typeof(SystemDeviceEnum) },
            { new Guid("E30629D1-27E5-11CE-875D-00608CB78066"), typeof(AudioRenderer) },
            { new Guid("F8388A40-D5BB-11D0-BE5A-0080C706568E"), typeof(InfTee) }
        };

        /// <summary>The stand-in class registered under a CLSID.</summary>
        public static Type GetTypeFromCLSID(Guid clsid, bool throwOnError)
        {
            Type type;
            if (!s_Classes.TryGetValue(clsid, out type) && throwOnError)
                throw new COMException("Class not registered: " + clsid.ToString("B"), HResult.REGDB_E_CLASSNOTREG);
            return type;
        }

        /// <summary>Creates the device or compressor that a moniker's display name names.</summary>
        public static object BindToMoniker(string monikerName)
        {
            DeviceMoniker moniker = DeviceCatalog.Find(monikerName);
            if (moniker == null)
                throw new COMException("No device named " + monikerName, HResult.MK_E_UNAVAILABLE);
            return moniker.CreateFilter();
        }

        /// <summary>The stand-in's objects are managed and hold nothing to release.</summary>
        public static int ReleaseComObject(object o)
        {
            if (o == null)
                throw new ArgumentNullException("o");
            return 0;
        }

        public static int CoCreateInstance(ref Guid clsid, IntPtr pUnkOuter, int dwClsContext, ref Guid iid, out IntPtr ptrIf)
        {
            ptrIf = IntPtr.Zero;
            // The stand-in's classes all run in-process.
            Type type = GetTypeFromCLSID(clsid, false);
            if (type == null || (dwClsContext & (int)CLSCTX.Inproc) == 0)
                return HResult.REGDB_E_CLASSNOTREG;
            object instance = Activator.CreateInstance(type);
            if (!Implements(instance, iid))
                return HResult.E_NOINTERFACE;
            ptrIf = Marshal.GetIUnknownForObject(instance);
            return HResult.S_OK;
        }

        /// <summary>Shows the object's settings in a modal frame.</summary>
        public static int OleCreatePropertyFrame(IntPtr hwndOwner, int x, int y, string lpszCaption, int cObjects, ref object ppUnk,
            int cPages, IntPtr pPageClsID, int lcid, int dwReserved, IntPtr pvReserved)
        {
            if (ppUnk == null)
                return HResult.E_POINTER;
            using (Form frame = new Form())
            {
                frame.Text = lpszCaption ?? (ppUnk is Filter ? ((Filter)ppUnk).Name : ((Pin)ppUnk).Name) + " Properties";
                frame.StartPosition = FormStartPosition.Manual;
                frame.Location = new Point(x, y);
                Button ok = new Button { Text = "OK", Dock = DockStyle.Bottom, DialogResult = DialogResult.OK };
                frame.Controls.Add(new PropertyGrid { Dock = DockStyle.Fill, SelectedObject = ppUnk, ToolbarVisible = false });
                frame.Controls.Add(ok);
                frame.AcceptButton = ok;
                frame.CancelButton = ok;
                frame.ShowDialog();
            }
            return HResult.S_OK;
        }

        /// <summary>Writes the text of an HRESULT into the buffer; returns its length.</summary>
        public static int AMGetErrorText(int hr, StringBuilder buf, int max)
        {
            string text;
            switch (hr)
            {
                case HResult.E_FAIL: text = "Unspecified error."; break;
                case HResult.E_NOINTERFACE: text = "No such interface supported."; break;
                case HResult.E_POINTER: text = "Invalid pointer."; break;
                case HResult.E_INVALIDARG: text = "The parameter is incorrect."; break;
                case HResult.E_UNEXPECTED: text = "Catastrophic failure."; break;
                case HResult.VFW_E_INVALIDMEDIATYPE: text = "The specified media type is invalid."; break;
                case HResult.VFW_E_NOT_FOUND: text = "An object or name was not found."; break;
                case HResult.VFW_E_CANNOT_CONNECT: text = "No combination of intermediate filters could be found to make the connection."; break;
                case HResult.VFW_E_NOT_STOPPED: text = "The operation could not be performed because the filter graph is not stopped."; break;
                default: text = "Unknown error 0x" + hr.ToString("X8") + "."; break;
            }
            if (text.Length >= max)
                text = text.Substring(0, Math.Max(0, max - 1));
            buf.Append(text);
            return text.Length;
        }

        internal static bool Implements(object o, Guid iid)
        {
            return Array.Exists(o.GetType().GetInterfaces(), i => i.GUID == iid);
        }
    }
}
