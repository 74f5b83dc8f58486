// Stand-in for WindowsMediaLib, the wrapper of the Windows Media Format SDK, which does not exist here.
// It holds the writer interfaces that the DirectShow ASF writer hands out, the writer's sink list and a
// network sink that keeps its protocol, client limit, port and open state. No media is encoded and the
// network sink opens no port: no streaming server runs behind it.
using System;
using System.Collections;
using System.Runtime.InteropServices;

namespace WindowsMediaLib
{
    public enum NetProtocol
    {
        HTTP = 0
    }

    public interface IWMWriterSink
    {
    }

    public interface IWMWriterNetworkSink : IWMWriterSink
    {
        int SetMaximumClients(int dwMaxClients);
        int SetNetworkProtocol(NetProtocol protocol);
        int Open(ref int pdwPortNum);
        int Close();
    }

    [Guid("96406BE3-2B2B-11d3-B36B-00C04F6108FF")]
    public interface IWMWriterAdvanced
    {
        int SetLiveSource(bool fIsLiveSource);
        int GetSinkCount(out int pcSinks);
        int GetSink(int dwSinkNum, out IWMWriterSink ppSink);
        int AddSink(IWMWriterSink pSink);
        int RemoveSink(IWMWriterSink pSink);
    }

    [Guid("962dc1ec-c046-4db8-9cc7-26ceae500817")]
    public interface IWMWriterAdvanced2 : IWMWriterAdvanced
    {
    }

    /// <summary>Configures the DirectShow ASF writer with a system profile.</summary>
    public interface IConfigAsfWriter
    {
        int ConfigureFilterUsingProfileGuid(Guid guidProfile);
    }

    public interface IServiceProvider
    {
        int QueryService(Guid guidService, Guid riid, out object ppvObject);
    }

    public static class WMUtils
    {
        public static int WMCreateWriterNetworkSink(out IWMWriterNetworkSink ppSink)
        {
            ppSink = new WMWriterNetworkSink();
            return 0;
        }
    }

    public static class WMError
    {
        public static void ThrowExceptionForHR(int hr)
        {
            if (hr < 0)
                throw new COMException("Windows Media error 0x" + hr.ToString("X8"), hr);
        }
    }

    /// <summary>The writer's advanced interface: its sinks and whether it writes a live source.</summary>
    public class WMWriterAdvanced : IWMWriterAdvanced2
    {
        private const int E_INVALIDARG = unchecked((int)0x80070057);
        private readonly ArrayList m_Sinks = new ArrayList();

        public bool IsLiveSource { get; private set; }

        public int SetLiveSource(bool fIsLiveSource)
        {
            IsLiveSource = fIsLiveSource;
            return 0;
        }

        public int GetSinkCount(out int pcSinks)
        {
            pcSinks = m_Sinks.Count;
            return 0;
        }

        public int GetSink(int dwSinkNum, out IWMWriterSink ppSink)
        {
            ppSink = dwSinkNum >= 0 && dwSinkNum < m_Sinks.Count ? (IWMWriterSink)m_Sinks[dwSinkNum] : null;
            return ppSink == null ? E_INVALIDARG : 0;
        }

        public int AddSink(IWMWriterSink pSink)
        {
            if (pSink == null || m_Sinks.Contains(pSink))
                return E_INVALIDARG;
            m_Sinks.Add(pSink);
            return 0;
        }

        public int RemoveSink(IWMWriterSink pSink)
        {
            if (!m_Sinks.Contains(pSink))
                return E_INVALIDARG;
            m_Sinks.Remove(pSink);
            return 0;
        }
    }

    /// <summary>The network sink: its settings and open state only.</summary>
    public class WMWriterNetworkSink : IWMWriterNetworkSink
    {
        private const int E_INVALIDARG = unchecked((int)0x80070057);
        private const int E_UNEXPECTED = unchecked((int)0x8000FFFF);

        public NetProtocol Protocol { get; private set; }
        public int MaximumClients { get; private set; }
        public int Port { get; private set; }
        public bool IsOpen { get; private set; }

        public int SetMaximumClients(int dwMaxClients)
        {
            if (dwMaxClients < 0)
                return E_INVALIDARG;
            MaximumClients = dwMaxClients;
            return 0;
        }

        public int SetNetworkProtocol(NetProtocol protocol)
        {
            Protocol = protocol;
            return 0;
        }

        public int Open(ref int pdwPortNum)
        {
            if (IsOpen)
                return E_UNEXPECTED;
            Port = pdwPortNum;
            IsOpen = true;
            return 0;
        }

        public int Close()
        {
            IsOpen = false;
            return 0;
        }
    }
}
