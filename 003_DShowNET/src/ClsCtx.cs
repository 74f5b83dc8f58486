using System;

namespace DShowNET
{
    /// <summary>
    /// CLSCTX enumeration specifies the context in which an object manager loads an executeable code an object.
    /// </summary>
    [Flags]
    internal enum CLSCTX
    {
        /// <summary>
        /// CLSCTX_INPROC = CLSCTX_INPROC_SERVER | CLSCTX_INPROC_HANDLER
        /// </summary>
        Inproc = 0x3,
        /// <summary>
        /// CLSCTX_SERVER = CLSCTX_INPROC_SERVER | CLSCTX_LOCAL_SERVER | CLSCTX_REMOTE_SERVER
        /// </summary>
        Server = 0x15,
        /// <summary>
        /// CLSCTX_ALL = CLSCTX_INPROC_SERVER | CLSCTX_INPROC_HANDLER | CLSCTX_LOCAL_SERVER | CLSCTX_REMOTE_SERVER
        /// </summary>
        All = 0x17
    }
}
