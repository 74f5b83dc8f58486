/*
 * Defines the configuration types for a capture-and-stream setup: crossbar input connectors, video
 * encoding profiles with a fixed catalogue, device entries, connector and tuner enums, and a
 * settings record. VideoInputConnector pairs a DirectShow crossbar with an input and output pin
 * and a display name. Its ConnectorType maps the DirectShow connector type onto the local
 * InputConnectorType enum by numeric value. VideoProfiles builds twelve fixed VideoProfile
 * instances, and AllProfiles hands them out in a fresh list on each call. StreamConfigs holds the
 * current selections as plain fields.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Collections;
using System.Runtime.InteropServices;
using DShowNET;
using WindowsMediaLib;
using Microsoft.Win32;
using System.Xml.Serialization;

namespace AsfStream
{
    public class VideoInputConnector
    {
        /// <summary>
        /// Equals calls Equals on this field, so a connector used on the left of Equals must have a
        /// crossbar.
        /// </summary>
        internal IAMCrossbar crossbar = null;
        /// <summary>
        /// Crossbar pin indices for this route; Equals compares both pins.
        /// </summary>
        internal int inPin;
        internal int outPin;
        internal PhysicalConnectorType connectorType;
        internal string name;

        /// <summary>
        /// Reachable only from inside the class, so outside code must use the internal constructor,
        /// which fills every field.
        /// </summary>
        private VideoInputConnector() { }

        internal VideoInputConnector(IAMCrossbar xbar, PhysicalConnectorType contype, int ipin, int opin)
        {
            crossbar = xbar;
            inPin = ipin;
            outPin = opin;
            connectorType = contype;
            // The display name depends only on the connector type, so two connectors of the same
            // type on different pins share a name.
            name = InputConnectorNames.toString(contype);
        }

        /// <summary>
        /// Dispose releases nothing itself; it only tells the GC to skip this finalizer, and the
        /// finalizer in turn only calls Dispose.
        /// </summary>
        ~VideoInputConnector()
        {
            Dispose();
        }

        public void Dispose()
        {
            GC.SuppressFinalize(this);
        }

        public string Name
        {
            get { return name; }
        }

        public InputConnectorType ConnectorType
        {
            // Converts by number, so a stored value of 2 yields Video_Composite; a value with no
            // named member still converts without error, giving an unnamed enum value.
            get { return (InputConnectorType)Enum.ToObject(typeof(InputConnectorType), (int)connectorType); }
        }

        /// <summary>
        /// Two connectors are equal when pins, type and crossbar match; name is not compared
        /// because it follows from the type.
        /// </summary>
        public override bool Equals(object obj)
        {
            VideoInputConnector inputconnector = obj as VideoInputConnector;
            if (inputconnector == null)
                return false;
            if (inPin != inputconnector.inPin)
                return false;
            if (outPin != inputconnector.outPin)
                return false;
            if (connectorType != inputconnector.connectorType)
                return false;
            if (!(crossbar.Equals(inputconnector.crossbar)))
                return false;
            return true;
        }

        /// <summary>
        /// Returns the identity hash, so hash-based lookups find only the same instance even where
        /// Equals reports equality.
        /// </summary>
        public override int GetHashCode()
        {
            return base.GetHashCode();
        }
    }

    public class VideoProfile
    {
        private string name = null;
        private string description = null;
        private float bitrate;
        private Size resolution = new Size(0, 0);
        private Guid guid = Guid.Empty;

        /// <summary>
        /// Placeholder profile with zero resolution, zero bitrate and an empty Guid.
        /// </summary>
        public VideoProfile() { name = "Dummy Profile"; description = "No video or audio"; guid = Guid.Empty; }

        public VideoProfile(string name, string description, int x, int y, float bitrate, Guid guid)
        {
            this.name = name;
            this.description = description;
            this.resolution = new Size(x, y);
            this.bitrate = bitrate;
            this.guid = guid;
        }

        ~VideoProfile()
        {
            Dispose();
        }

        public void Dispose()
        {
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Equal only when all five fields match; bitrate is compared as an exact float.
        /// </summary>
        public override bool Equals(object obj)
        {
            VideoProfile profile = obj as VideoProfile;
            if ((object)profile == null)
                return false;
            if (!profile.Name.Equals(name))
                return false;
            if (!profile.Description.Equals(description))
                return false;
            if (!profile.Resolution.Equals(resolution))
                return false;
            if (!profile.Bitrate.Equals(bitrate))
                return false;
            if (!profile.Guid.Equals(guid))
                return false;
            return true;
        }

        public override int GetHashCode()
        {
            return base.GetHashCode();
        }

        public string Name
        {
            get { return name; }
        }

        public string Description
        {
            get { return description; }
        }

        public Size Resolution
        {
            get { return resolution; }
        }

        /// <summary>
        /// Catalogue values follow the Kbps figures in the descriptions, for example 256.0 for Web
        /// Medium.
        /// </summary>
        public float Bitrate
        {
            get { return bitrate; }
        }

        public Guid Guid
        {
            get { return guid; }
        }
    }

    public class VideoProfiles
    {
        /// <summary>
        /// Each get builds a new list, so callers may add or remove items freely, but the elements
        /// are the shared static instances. Order is Mobile, PDA, Web, LAN, low to high within each
        /// group.
        /// </summary>
        public static ArrayList AllProfiles
        {
            get
            {
                return new ArrayList() { Mobile_Low, Mobile_Medium, Mobile_High, PDA_Low, PDA_High, Web_Low, Web_Medium, Web_High, Web_Very_High, LAN_Low, LAN_Medium, LAN_High };
            }
        }

        /// <summary>
        /// These fields are public and not readonly, so assigning one changes what later
        /// AllProfiles calls return.
        /// </summary>
        public static VideoProfile Mobile_Low = new VideoProfile("Mobile Low", "Video for web servers (28.8 Kbps)", 160, 120, 28.0f, new Guid("{70A32E2B-E2DF-4EBD-9105-D9CA194A2D50}"));
        public static VideoProfile Mobile_Medium = new VideoProfile("Mobile Medium", "Video for web servers (56 Kbps)", 176, 144, 56.0f, new Guid("{DEF99E40-57BC-4AB3-B2D1-B6E3CAF64257}"));
        public static VideoProfile Mobile_High = new VideoProfile("Mobile High", "Video for single-channel ISDN (64 Kbps)", 240, 176, 64.0f, new Guid("{C2B7A7E9-7B8E-4992-A1A1-068217A3B311}"));
        public static VideoProfile PDA_Low = new VideoProfile("PDA Low", "Video for color PDA devices (150 Kbps)", 208, 160, 150.0f, new Guid("{0F472967-E3C6-4797-9694-F0304C5E2F17}"));
        public static VideoProfile PDA_High = new VideoProfile("PDA High", "Video for color PDA devices (225 Kbps)", 208, 160, 225.0f, new Guid("{F55EA573-4C02-42B5-9026-A8260C438A9F}"));
        public static VideoProfile Web_Low = new VideoProfile("Web Low", "Video for email and dual-channel ISDN (128 Kbps)", 320, 240, 128.0f, new Guid("{D9F3C932-5EA9-4C6D-89B4-2686E515426E}"));
        public static VideoProfile Web_Medium = new VideoProfile("Web Medium", "Video for broadband NTSC (256 Kbps)", 320, 240, 256.0f, new Guid("{AFE69B3A-403F-4A1B-8007-0E21CFB3DF84}"));
        public static VideoProfile Web_High = new VideoProfile("Web High", "Video for broadband NTSC (384 Kbps)", 320, 240, 384.0f, new Guid("{F3D45FBB-8782-44DF-97C6-8678E2F9B13D}"));
        public static VideoProfile Web_Very_High = new VideoProfile("Web Very High", "Video for broadband NTSC (768 Kbps)", 320, 240, 768.0f, new Guid("{0326EBB6-F76E-4964-B0DB-E729978D35EE}"));
        /// <summary>
        /// Shares the 768 bitrate with Web_Very_High but differs in resolution and Guid, so Equals
        /// keeps them apart.
        /// </summary>
        public static VideoProfile LAN_Low = new VideoProfile("Lan Low", "Video for broadband film content (768 Kbps)", 640, 480, 768.0f, new Guid("{7A747920-2449-4D76-99CB-FDB0C90484D4}"));
        public static VideoProfile LAN_Medium = new VideoProfile("Lan Medium", "Video for broadband film content (1500 Kbps total)", 640, 480, 1500.0f, new Guid("{F6A5F6DF-EE3F-434C-A433-523CE55F516B}"));
        public static VideoProfile LAN_High = new VideoProfile("Lan High", "Video for broadband NTSC (2 Mbps total)", 640, 480, 2000.0f, new Guid("{AA980124-BF10-4E4F-9AFD-4329A7395CFF}"));
    }

    /// <summary>
    /// A device entry pairing a numeric ID with its display name.
    /// </summary>
    public struct AVDevice
    {
        public int ID;
        public string Name;
    }

    public enum ETunerInputType
    {
        Cable,
        Antenna,
    }

    /// <summary>
    /// Numbers must line up with PhysicalConnectorType, because VideoInputConnector.ConnectorType
    /// converts by value: video types start at 1 and audio types at 4096.
    /// </summary>
    public enum InputConnectorType
    {
        Video_Tuner = 1,
        Video_Composite = 2,
        Video_SVideo = 3,
        Video_RGB = 4,
        Video_YRYBY = 5,
        Video_SerialDigital = 6,
        Video_ParallelDigital = 7,
        Video_SCSI = 8,
        Video_AUX = 9,
        Video_1394 = 10,
        Video_USB = 11,
        Video_VideoDecoder = 12,
        Video_VideoEncoder = 13,
        Video_SCART = 14,
        Video_Black = 15,
        Audio_Tuner = 4096,
        Audio_Line = 4097,
        Audio_Mic = 4098,
        Audio_AESDigital = 4099,
        Audio_SPDIFDigital = 4100,
        Audio_SCSI = 4101,
        Audio_AUX = 4102,
        Audio_1394 = 4103,
        Audio_USB = 4104,
        Audio_AudioDecoder = 4105,
    }

    /// <summary>
    /// Settings record as a value type, so assigning it copies every field.
    /// </summary>
    public struct StreamConfigs
    {
        public int videodevice;
        public int audiodevice;
        public int channel;
        public int countrycode;
        /// <summary>
        /// Connectors and the video profile are held as strings rather than as the objects above.
        /// </summary>
        public string currentaudioinputconnector;
        public string currentvideoinputconnector;
        public string currentvideoprofile;
        public int currenttvformat;
        public int tunertype;
        /// <summary>
        /// Window position, kept with the stream settings.
        /// </summary>
        public int window_x;
        public int window_y;
        public int audiocodec;
        public int videocodec;
    }
}
